/*
 * Loads payment layout records from pipe-delimited text files and Excel workbooks into an
 * in-memory table, validates each row, shows it in a grid and saves rows through the payments
 * business layer. Ribbon handlers start the work on threads through CLS_BackgroundCallBack, and
 * the worker methods report progress by firing events whose StepCustom code (BEGIN, SHOWSPLASH,
 * REFRESHSOURCE, FINISHED, FINISHEDALL, ERROR) CallBack_GralCallBack turns into splash, grid and
 * message updates. TablaTemporal is shared state: each load handler recreates it and calls
 * CargarEstructuraTabla before a load thread fills it, and ImportData later reads it. In
 * multi-company mode each company row drives VerifySelectProject, which rewrites the global
 * connection settings, and the starting project is restored in finally blocks. With IsAutomatic
 * set, Load triggers a load, the load triggers the import, and the form closes without dialogs.
 */
#region Imports

using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using LORVAVEX.MINETRA.WinForms;
using System.IO;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.BackgroundTask;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP;
using System.Data;
using Microsoft.Win32;
using System.Diagnostics;
using DevExpress.XtraPrinting;
using DevExpress.XtraGrid;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.EVRERA;
using DevExpress.Utils;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using ClosedXML.Excel;
using SpreadsheetGear;
using System.Linq.Expressions;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;

#endregion

namespace LORVAVEX.MINETRA.Satelites.AuditaNETWinForms.Forms.ERP {
    /// <summary>
    /// <para>Descripcion: Forma que permite cargar el archivo txt, además de exportar el mismo</para>
    /// </summary>
    public partial class xERP120010 : eBookGeneralRibbonForm {
        #region Variables

        /// <summary>
        /// Working table of parsed rows. CreateRow writes it by position (0 to 32), so the column
        /// order built in CargarEstructuraTabla is a contract with those indices. The load handlers
        /// replace it with a new instance before every load.
        /// </summary>
        DataTable TablaTemporal = new DataTable();
        /// <summary>
        /// Set by CreateRow from the HasError value of the latest row that belongs to the company,
        /// and read by ProcesarArchivos after the whole file is parsed to choose the error folder
        /// or the success folder.
        /// </summary>
        private bool HayErroresArchivo;
        /// <summary>
        /// CreateRow sets this to true on entry and to false when the row's RFC does not match;
        /// ProcesarArchivos moves a file only while it is true, so the value left by the file's
        /// last parsed line decides.
        /// </summary>
        private bool PerteneceAEmpresa;
        /// <summary>
        /// Raised by ProcesarArchivos when a company file ends with errors and cleared by both load
        /// handlers; ImportData asks the user to confirm the import while it is true.
        /// </summary>
        private bool ErrorAlCargar = false;
        /// <summary>
        /// Created in Load; the settings handler and CargarDatosMultiempresa read the configuration
        /// through it.
        /// </summary>
        private CLS_ConfigERP_BAL ConfigBAL;
        /// <summary>
        /// Holds the input, success and error folders shown in the three path boxes.
        /// </summary>
        private CLS_ConfigERPInfo ConfigInfo;
        /// <summary>
        /// Used in Load to read the current company.
        /// </summary>
        private CLS_CompaniaBAL CompanyBAL;
        /// <summary>
        /// Supplies the RFC used by single-company row validation, the label text and the file name
        /// of the unissued payments report.
        /// </summary>
        private CLS_CompaniaInfo CompanyInfo;

        /// <summary>
        /// Bridge between the worker threads and the form: workers call FireEvent, and the
        /// subscription made in Load routes each response to CallBack_GralCallBack.
        /// </summary>
        private CLS_BackgroundCallBack CallBack;
        /// <summary>
        /// Shown on BEGIN and hidden on ERROR, FINISHED and FINISHEDALL.
        /// </summary>
        private CTRL_LoadingSplash LoadingSplash;
        /// <summary>
        /// Company rows loaded by CargarEmpresas, with a Proyecto column from the XML file and an
        /// RFC column filled per project; it stays null unless Multiempresa is set and the file
        /// qualifies.
        /// </summary>
        private DataTable dtEmpresas;
        
        #endregion

        #region Propiedades

        /// <summary>
        /// When true, Load clicks the load button itself, each load method calls ImportData in its
        /// finally block, message boxes are skipped and the form closes on ERROR or FINISHEDALL.
        /// </summary>
        public Boolean IsAutomatic = false;

        /// <summary>
        /// When true, the FINISHEDALL step exports the grid to a timestamped log file before hiding
        /// the splash.
        /// </summary>
        public Boolean SaveLog = false;

        /// <summary>
        /// Read in Load to decide whether to load companies, and by CreateRow to validate the RFC
        /// against the company table instead of the single company.
        /// </summary>
        public Boolean Multiempresa = false;

        /// <summary>
        /// Makes the unissued payments button visible in Load and makes ImportarDatos write that
        /// report after saving.
        /// </summary>
        public bool SavePaymentsNotIssued { get; set; }

        #endregion

        public xERP120010(){
            InitializeComponent();
        }
        #region Methods
        /// <summary>
        /// Recreates the splash manager when the field is null and shows the wait form only if it
        /// is hidden, so repeated calls just replace the caption and description.
        /// </summary>
        private void MessageToSplash(string _caption, string _description){
            if (splash == null){
                splash = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(LORVAVEX.MINETRA.WinForms.WaitForm1), false, false);
            }
            if (!splash.IsSplashFormVisible){
                splash.ShowWaitForm();
            }
            splash.SetWaitFormCaption(_caption);
            splash.SetWaitFormDescription(_description);
        }

        /// <summary>
        /// Closes the wait form if it is showing and then disposes the manager; both import methods
        /// call it from their finally blocks.
        /// </summary>
        private void CloseSplash(){
            if( splash != null ){
                if(splash.IsSplashFormVisible){
                    splash.CloseWaitForm();
                }
                splash.Dispose();
            }
        }

        /// <summary>
        /// Runs on a worker thread. With IsFile false the path is a folder whose .txt files and
        /// then Excel files are parsed; with IsFile true it is a '|'-joined list of files. Each
        /// file is parsed into _TablaTemporal and then moved by ProcesarArchivos. A blank path
        /// fires no event at all, yet the finally block still runs ImportData in automatic mode,
        /// and ImportData reports an empty table.
        /// </summary>
        private void CargarDatos(string filesPath, DataTable _TablaTemporal, Boolean IsFile = false) {
            try{
                // Trim makes a path of only spaces count as empty.
                if( !string.IsNullOrEmpty(filesPath.Trim()) ){
                    // BEGIN disables the form's events and shows the splash before any file is
                    // touched.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BEGIN" });
                    int numArchivos = 0;
                    if (!IsFile){
                        DirectoryInfo DirInfo = new DirectoryInfo(filesPath);
                        if (DirInfo.GetFiles("*.txt").Length > 0 || DirInfo.GetFiles("*.xls*").Length > 0){//Buscar los archivos el diercotorio
                            numArchivos += DirInfo.GetFiles("*.txt").Length;

                            // Each file is moved right after it is parsed, because
                            // ProcesarArchivos reads the flags the last CreateRow call left for
                            // that file.
                            foreach (FileInfo file in DirInfo.GetFiles("*.txt")){
                                TextToRow(CallBack, file.FullName, file.Name, ref _TablaTemporal);
                                ProcesarArchivos(file.FullName);
                            }

                            numArchivos += DirInfo.GetFiles("*.xls").Length;
                            foreach (FileInfo file in DirInfo.GetFiles("*.xls*")){
                                TextToRow(CallBack, file.FullName, file.Name, ref _TablaTemporal);
                                ProcesarArchivos(file.FullName);
                            }
                        }
                    }
                    else{// cuando es seleccion de un archivo
                        // The separator matches the string.Join("|", ...) in
                        // LoadFileBarButtonItem_ItemClick; '|' cannot occur in a Windows file
                        // name, so the split gives back the original paths.
                        string[] filePaths = filesPath.Split('|');

                        // Every selected path counts as a file here, so the final message reports
                        // success whenever at least one path was passed.
                        numArchivos = filePaths.Length;
                        foreach (string file in filePaths){
                            FileInfo fil = new FileInfo(file);
                            TextToRow(CallBack, file, fil.Name, ref _TablaTemporal);
                            ProcesarArchivos(fil.FullName);
                        }

                    }

                    // The grid is bound once, after all files are parsed, by handing the filled
                    // table to the UI handler.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "REFRESHSOURCE", TableValue = _TablaTemporal });

                    // FINISHED re-enables events and hides the splash; a count of zero, e.g. a
                    // folder holding only .csv files, yields the "No se encontraron archivos
                    // validos" message.
                    CallBack.FireEvent(
                        new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED", MssgGral = numArchivos > 0 ? "Archivo(s) importado(s) correctamente." : "No se encontraron archivos validos" });
                }
            }
            catch(Exception ex){
                // Any failure, including the wrapped exceptions thrown by TextToRow and
                // ProcesarArchivos, becomes an ERROR event carrying a prefixed message such as
                // "CargarDatos: TextToRow: ...".
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = string.Format("CargarDatos: {0}", ex.Message) });
            } finally{
                // Placed in finally so automatic mode proceeds to the import even after an ERROR;
                // ImportData itself handles an empty table.
                if (IsAutomatic){
                    ImportData();
                }
            }
        }

        /// <summary>
        /// Decides where a parsed file goes using the state CreateRow left: files whose rows do not
        /// belong to the company are left in place, and the others go to the error folder or the
        /// success folder.
        /// </summary>
        private void ProcesarArchivos(string FileName) {
            try{
                if (PerteneceAEmpresa){//Es un registro para esta empresa
                                       ///Movemos el archivo al directorio que le corresponde
                    string Ruta = HayErroresArchivo ? ErrorbuttonEdit.Text : CorrectosbuttonEdit.Text;
                    // An empty destination leaves the file in the input folder, where the next
                    // folder load reads it again.
                    if (!string.IsNullOrEmpty(Ruta.Trim())){
                        MoverArchivo(Ruta, FileName);
                    }
                    if (HayErroresArchivo)////El Archivo tiene errores
                        ErrorAlCargar = true;
                }
            }
            catch (Exception ex){
                // The method name is prepended so the ERROR message shows where the failure
                // happened.
                throw new Exception(string.Format("ProcesarArchivos: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Multi-company variant of CargarDatos. It remembers the active project, and for each
        /// company row switches to that row's project and scans that project's configured input
        /// folder. The grid is refreshed once after all companies, and the starting project is
        /// restored in the finally block even when a company fails.
        /// </summary>
        private void CargarDatosMultiempresa(string filesPath, DataTable _TablaTemporal, Boolean IsFile = false) {
            string ProjectNowId = PROCNASA.GLOBAL.CONFIG.ProjectCode;
            try{
                int numArchivos = 0;
                
                foreach (DataRow Empresa in dtEmpresas.Rows){// Se recorren las empresas cagadas desde el archivo de empresas
                    // VerifySelectProject rewrites the global connection settings, so the
                    // configuration lookup that follows runs under this company's project.
                    VerifySelectProject(Empresa["Proyecto"].ToString());

                    new CLS_ConfigERP_BAL();
                    // This local ConfigInfo hides the field of the same name; its TxtPath is the
                    // folder scanned for this company.
                    CLS_ConfigERPInfo ConfigInfo = ConfigBAL.GetEntityObjectTopOne();
                    if(!IsFile){
                        // Companies with no input folder configured are skipped without any event.
                        if (!string.IsNullOrEmpty(ConfigInfo.TxtPath.Trim())) {
                            DirectoryInfo DirInfo = new DirectoryInfo(ConfigInfo.TxtPath);
                            // BEGIN is fired once per company that has an input folder, each time
                            // showing the splash again.
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BEGIN" });
                            if (DirInfo.GetFiles("*.txt").Length > 0 || DirInfo.GetFiles("*.xls*").Length > 0){
                                numArchivos += DirInfo.GetFiles("*.txt").Length;
                                foreach (FileInfo file in DirInfo.GetFiles("*.txt")){
                                    TextToRow(CallBack, file.FullName, file.Name, ref _TablaTemporal);
                                    ProcesarArchivos(file.FullName);
                                }

                                numArchivos += DirInfo.GetFiles("*.xls").Length;
                                foreach (FileInfo file in DirInfo.GetFiles("*.xls*")){
                                    TextToRow(CallBack, file.FullName, file.Name, ref _TablaTemporal);
                                    ProcesarArchivos(file.FullName);
                                }
                            }
                        }
                    }else{
                        string[] filePaths = filesPath.Split('|');
                        numArchivos = filePaths.Length;
                        foreach (string file in filePaths){
                            FileInfo fil = new FileInfo(file);
                            TextToRow(CallBack, file, fil.Name, ref _TablaTemporal);
                            ProcesarArchivos(fil.FullName);
                        }
                    }
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "REFRESHSOURCE", TableValue = _TablaTemporal });
                CallBack.FireEvent(
                    new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED", MssgGral = numArchivos > 0 ? "Archivo(s) importado(s) correctamente." : "No se encontraron archivos validos" });
            }catch(Exception ex){
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = string.Format("CargarDatos: {0}", ex.Message) });
            }finally{
                // Restoring the starting project keeps later work in the form pointed at the
                // database it started with.
                VerifySelectProject(ProjectNowId);
                if (IsAutomatic){
                    ImportData();
                }
            }
            
        }

        /// <summary>
        /// Parses one file into rows of _TablaTemporal. Text lines and Excel rows are both
        /// normalised to the form "|field1|field2|...|" and split on '|', so datos[0] is empty and
        /// field n sits at datos[n]; for example "1.0|RFC|..." becomes "|1.0|RFC|...|" and datos[1]
        /// is "1.0". The count starts at 1 for each file and advances only when CreateRow adds a
        /// row, so No numbers the accepted rows of each file.
        /// </summary>
        private void TextToRow(CLS_BackgroundCallBack Callback, string path, string archivo, ref DataTable _TablaTemporal){
            try{
                int count = 1;
                FileInfo file = new FileInfo(path);
                // The extension comparison ignores case, so a file ending in ".TXT" is read as
                // text too.
                if (string.Equals(file.Extension, ".txt", StringComparison.OrdinalIgnoreCase)){
                    // The using block closes the reader even when CreateRow throws partway through
                    // the file.
                    using (System.IO.StreamReader sreader = new System.IO.StreamReader(path)){
                    string fileLines = string.Empty;
                    while ((fileLines = sreader.ReadLine()) != null){
                        // A SHOWSPLASH event per line keeps the caption showing the next row
                        // number and the file name.
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = string.Format("Procesando archivos...{0} ", count), MssgDet = new FileInfo(path).Name });
                        // Blank or whitespace-only lines are skipped and do not consume a row
                        // number.
                        if (!string.IsNullOrWhiteSpace(fileLines)){
                            //validacion a las líneas leidas que no existan llegar con el inicio o con delimitador final
                            if (!fileLines.Trim().Substring(0, 1).Equals("|")){
                                fileLines = $"|{fileLines}";
                            }
                            if (!fileLines.Substring(fileLines.Trim().Length - 1, 1).Equals("|")){
                                fileLines = $"{fileLines}|";
                            }
                            // Split keeps empty entries, so empty fields keep their positions:
                            // "|a||b|" gives "", "a", "", "b", "".
                            string[] datos = fileLines.Split('|');
                            CreateRow(datos, archivo, ref count, ref _TablaTemporal);
                        }
                    }
                    sreader.Close();
                    }
                }
                else
                {
                    // Any extension other than .txt is read as a workbook; every row of every
                    // sheet is passed on, header rows included, and CreateRow drops those whose
                    // second field holds no version text.
                    DataSet dataSet = GetExcelDataSet(path);
                    if(dataSet != null && dataSet.Tables.Count >0){
                        foreach (DataTable dt in dataSet.Tables){
                            foreach (DataRow row in dt.Rows){
                                string fileLines = string.Empty;
                                for (int i = 0; i < row.ItemArray.Length; i++){
                                    // Each cell is followed by '|', so cells A and B become "A|B|"
                                    // and then "|A|B|" after the opening pipe is added.
                                    fileLines += $"{row.ItemArray[i].ToString()}|";
                                }
                                //validacion a las líneas leidas que no existan llegar con el inicio o con delimitador final
                                if (!fileLines.Trim().Substring(0, 1).Equals("|")){
                                    fileLines = $"|{fileLines}";
                                }
                                if (!fileLines.Trim().Substring(fileLines.Trim().Length - 1, 1).Equals("|")){
                                    fileLines = $"{fileLines}|";
                                }
                                string[] datos = fileLines.Split('|');
                                CreateRow(datos, archivo, ref count, ref _TablaTemporal);
                            }
                        }
                        
                    }
                    
                }
            }catch(Exception ex){
                // Read and parse errors are wrapped with the method name and stop the whole load
                // in the caller's catch.
                throw new Exception( string.Format("TextToRow: {0}",ex.Message ));
            }
        }

        /// <summary>
        /// Tries the SpreadsheetGear reader first and, on any exception from it, the ClosedXML
        /// reader; only a failure of the second reader reaches the caller.
        /// </summary>
        DataSet GetExcelDataSet(string FileName){
            try{
                try{
                    return GetExcelData(FileName);
                }
                catch{
                    return GetExcelDataXLSX(FileName);
                }
            }
            catch (Exception ex){ 
                throw new Exception(string.Format("GetExcelDataSet: {0}",ex.Message));
            }
        }
        DataSet GetExcelData(string FileName){
            try{
                //create IWorkbook object
                IWorkbook workbook = Factory.GetWorkbook(FileName);

                // FormattedText returns each cell as its displayed text, so numbers and dates
                // arrive in their formatted form.
                DataSet da = workbook.GetDataSet(SpreadsheetGear.Data.GetDataFlags.FormattedText);
                return da;

            }
            catch (Exception ex){
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Builds one DataTable per worksheet with ClosedXML. A first pass records the column of
        /// the first used cell it meets (valueToStart) and the highest used column (lastColum); the
        /// table gets lastColum text columns, and a second pass copies the cells from valueToStart
        /// to lastColum into those columns starting at index 0. Example: data in columns B to D
        /// gives valueToStart 2 and lastColum 4, so four columns are created, B to D fill Column_0
        /// to Column_2 and Column_3 stays empty.
        /// </summary>
        DataSet GetExcelDataXLSX(string FileName){
            try{
                DataSet DS = null;
                using (XLWorkbook workBook = new XLWorkbook(FileName)){
                    int wSheetCount = workBook.Worksheets.Count();
                    DS = new DataSet(Path.GetFileName(FileName));
                    for (int i = 1; i <= wSheetCount; i++){
                        IXLWorksheet wrkSheet = workBook.Worksheet(i);
                        int valueToStart = 0;
                        int lastColum = 0;
                        DataTable dtData = new DataTable(wrkSheet.Name);
                        foreach (var row in wrkSheet.Rows()){
                            foreach (var cell in row.Cells()){
                                if (valueToStart == 0)
                                {
                                    valueToStart = cell.Address.ColumnNumber;
                                }
                                if (cell.Address.ColumnNumber > lastColum)
                                {
                                    lastColum = cell.Address.ColumnNumber;
                                }
                            }
                        }
                        for (int l = 0; l < lastColum; l++)
                        {
                            dtData.Columns.Add(string.Format("Column_{0}", l));
                        }
                        foreach (var row in wrkSheet.Rows()){
                            // A row is added for every sheet row the library enumerates before its
                            // cells are copied, so each sheet row yields exactly one table row.
                            dtData.Rows.Add();
                            int x = 0;
                            foreach (var cell in row.Cells(valueToStart, lastColum))
                            {
                                // Cell.Value.ToString() gives the raw value, not the display
                                // format used by the first reader, so the same workbook can
                                // produce different text depending on which reader succeeded.
                                dtData.Rows[dtData.Rows.Count - 1][x] = cell.Value.ToString();
                                x++;
                            }
                        }
                        wrkSheet = null;
                        DS.Tables.Add(dtData);
                    }
                    workBook.Dispose();
                }
                return DS;
            }
            catch (Exception ex){ 
                throw new Exception(string.Format("GetExcelDataXLSX: {0}",ex.Message));
            }
        }

        /// <summary>
        /// Validates one split line and appends one row to _TablaTemporal. Lines whose second field
        /// contains none of "1.0", "1.2" or "2.0" are dropped with no row, no number and no flag
        /// change. A line with more than 30 elements (at least 29 fields) is mapped field n to
        /// column n for n from 1 to 29, with a missing or unparsable required value recorded in
        /// HasError and Observaciones; a shorter line becomes a "Valores incompletos" row. The
        /// company flags used by ProcesarArchivos are updated at the end.
        /// </summary>
        private void CreateRow(string[] datos, string archivo, ref int count, ref DataTable _TablaTemporal) {
            try{
                DataRow DataRow;
                Boolean RowError = false;
                string Errron = "";
                // Reset for every line, so a file is judged by the RFC of its last parsed line.
                PerteneceAEmpresa = true;

                // The test is a substring match, so a value such as "1.2" or "2.0" anywhere in the
                // version field passes. A line with fewer than two elements fails here and is
                // rethrown with the CreateRow prefix.
                if (!new string[] { "1.0", "1.2", "2.0" }.Any(datos[1].Contains)) {
                    return;
                }
                
                // After normalisation a line with n fields splits into n + 2 elements, so more
                // than 30 means at least fields 1 to 29 are present.
                if (datos.Length > 30){
                    DataRow  = _TablaTemporal.NewRow();
                    // The row takes the current number and the counter then advances for the next
                    // accepted row.
                    DataRow[0] = count++;
                    double LocalDouble;
                    if (datos[2] != null && datos[10] != null){
                        if (Multiempresa && dtEmpresas != null && dtEmpresas.Rows.Count > 0){// Se valida que este habilitada la multiempresa para comprarar con las empresas
                            // The RFC is trimmed and upper-cased and its single quotes are doubled
                            // so it can sit inside the quoted Select filter.
                            DataRow[] Rows = dtEmpresas.Select(string.Format("RFC = '{0}'",datos[2].ToString().Trim().ToUpper().Replace("'", "''")));
                            if (Rows == null || Rows.Length == 0){
                                RowError = true;
                                Errron += "RFC no pertenece a la empresa, ";
                                PerteneceAEmpresa = false;
                            }
                        }
                        else{
                            // In single-company mode the RFC is compared with the current
                            // company's RFC after trimming and upper-casing both sides.
                            if(CompanyInfo.Rfc.ToUpper().Trim() != datos[2].ToString().Trim().ToUpper()){
                                RowError = true;
                                Errron += "RFC no pertenece a la empresa, ";
                                PerteneceAEmpresa = false;
                            }
                        }
                    }else{
                        RowError = true;
                        Errron += "RFC Empresa Obligatorio, ";
                    }

                    if (datos[1] != null){
                        if(!string.IsNullOrEmpty(datos[1].ToString().Trim()))
                            DataRow[1] = datos[1].ToString().Trim();
                        else{
                            RowError = true;
                            Errron = "Version, ";
                        }
                        
                    }
                    if (datos[2] != null){
                        if(!string.IsNullOrEmpty(datos[2].ToString().Trim()))
                            DataRow[2] = datos[2].ToString().Trim().ToUpper();
                    }
                    if (datos[3] != null){
                        if(!string.IsNullOrEmpty(datos[3].ToString().Trim()))
                            DataRow[3] = datos[3].ToString().Trim();
                        else{
                            RowError = true;
                            Errron += "Origen Comprobante, ";
                        }
                    }
                    if (datos[4] != null){
                        if(!string.IsNullOrEmpty(datos[4].ToString().Trim()))
                            DataRow[4] = datos[4].ToString().Trim();
                        else{
                            RowError = true;
                            Errron += "TipoComprobante, ";
                        }
                    }
                    if (datos[5] != null){
                        if (!string.IsNullOrEmpty(datos[5].ToString().Trim())){
                            DataRow[5] = datos[5].ToString().Trim();
                        }
                        else{
                            RowError = true;
                            Errron += "No. Documento de Pago, ";
                        }
                    }
                    if (datos[6] != null){
                        if (!string.IsNullOrEmpty(datos[6].ToString().Trim()))
                            DataRow[6] = datos[6].ToString().Trim();
                    }
                    if (datos[7] != null){
                        if(!string.IsNullOrEmpty(datos[7].ToString().Trim()))
                            DataRow[7] = datos[7].ToString().Trim();
                    }
                    if (datos[8] != null){
                        if (!string.IsNullOrEmpty(datos[8].ToString().Trim()))
                            DataRow[8] = datos[8].ToString().Trim().ToUpper();
                    }
                    if (datos[9] != null){
                        if (!string.IsNullOrEmpty(datos[9].ToString().Trim()))
                            DataRow[9] = datos[9].ToString().Trim();
                    }
                    if (datos[10] != null){
                        if(!string.IsNullOrEmpty(datos[10].ToString().Trim()))
                            DataRow[10] = datos[10].ToString().Trim().ToUpper();
                        else{
                            RowError = true;
                            Errron += "RFC Receptor, ";
                        }
                    }
                    if (datos[11] != null){
                        if(!string.IsNullOrEmpty(datos[11].ToString().Trim()))
                            DataRow[11] = datos[11].ToString().Trim();
                    }
                    if (datos[12] != null){
                        if (!string.IsNullOrEmpty(datos[12].ToString().Trim()))
                            DataRow[12] = datos[12].ToString().Trim();
                        else{
                            RowError = true;
                            Errron += "Fecha Pago, ";
                        }
                    }
                    if (datos[13] != null){
                        if (!string.IsNullOrEmpty(datos[13].ToString().Trim()))
                            DataRow[13] = datos[13].ToString().Trim();
                        else {
                            // Forma de pago is required only when the version field contains "2.".
                            if (datos[1].ToString().Contains("2."))
                            {
                                RowError = true;
                                Errron += "Forma de pago, ";
                            }
                        }
                            
                    }
                    if (datos[14] != null){
                        if (!string.IsNullOrEmpty(datos[14].ToString().Trim()))
                            DataRow[14] = datos[14].ToString().Trim().ToUpper();
                        else{
                            RowError = true;
                            Errron += "Moneda, ";
                        }
                    }
                    if (datos[15] != null) {
                        if (!string.IsNullOrEmpty(datos[15].ToString().Trim())){
                            LocalDouble = 0;
                            // TryParse follows the current culture's number format; a failure
                            // leaves the cell empty and puts a bracketed conversion note at the
                            // front of the error text.
                            if (Double.TryParse(datos[15].ToString(), out LocalDouble))
                                DataRow[15] = LocalDouble;
                            else {
                                RowError = true;
                                Errron = "[Error de conversion de Tipo de Cambio] " + Errron;
                            }
                        }
                        else{
                            RowError = true;
                            Errron += "Tipo de Cambio, ";
                        }
                    }   
                    if (datos[16] != null) {
                        if (!string.IsNullOrEmpty(datos[16].ToString().Trim())){
                            LocalDouble = 0;
                            if (Double.TryParse(datos[16].ToString(), out LocalDouble))
                                DataRow[16] = LocalDouble;
                            else {
                                RowError = true;
                                Errron = "[Error de conversion de Monto Pago] " + Errron;
                            }
                        }
                        else {
                            RowError = true;
                            Errron += "Monto Pago, ";
                        }
                    }   
                    if (datos[17] != null){
                        if(!string.IsNullOrEmpty(datos[17].ToString().Trim()))
                            DataRow[17] = datos[17].ToString().Trim();
                        else{
                            RowError = true;
                            Errron += "Fecha Registro, ";
                        }
                    }
                    // Serie Factura may be empty only when UUID Factura is present.
                    if (datos[18] != null){
                        if(!string.IsNullOrEmpty(datos[18].ToString().Trim()))
                            DataRow[18] = datos[18].ToString().Trim();
                        else {
                            if (datos[20] == null || string.IsNullOrEmpty(datos[20].ToString().Trim())){
                                RowError = true;
                                Errron += "Al no tener valor el UUID Factura la Serie Factura es obligatorio, ";
                            }
                        }
                    }
                    // Folio Factura may be empty only when UUID Factura is present.
                    if (datos[19] != null){
                        if(!string.IsNullOrEmpty(datos[19].ToString().Trim()))
                            DataRow[19] = datos[19].ToString().Trim();
                        else {
                            if (datos[20] == null || string.IsNullOrEmpty(datos[20].ToString().Trim())){
                                RowError = true;
                                Errron += "Al no tener valor el UUID Factura el Folio Factura es obligatorio, ";
                            }
                        }
                    }
                    // UUID Factura may be empty only when both Serie and Folio Factura are
                    // present. Example: Serie "A", Folio "" and UUID "" record both the Folio and
                    // the UUID messages.
                    if (datos[20] != null){
                        if (!string.IsNullOrEmpty(datos[20].ToString().Trim()))
                            DataRow[20] = datos[20].ToString().Trim().ToUpper();
                        else {
                            if (datos[18] == null || string.IsNullOrEmpty(datos[18].ToString().Trim()) || 
                                datos[19] == null || string.IsNullOrEmpty(datos[19].ToString().Trim())){
                                RowError = true;
                                Errron += "Al no tener valor Serie y Folio Factura el UUID Factura es obligatorio, ";
                            }
                        }
                    }
                    if (datos[21] != null){
                        if(!string.IsNullOrEmpty(datos[21].ToString().Trim()))
                            DataRow[21] = datos[21].ToString().Trim();
                        else{
                            RowError = true;
                            Errron += "Fecha,  ";
                        }

                    }
                    if (datos[22] != null){
                        if (!string.IsNullOrEmpty(datos[22].ToString().Trim()))
                            DataRow[22] = datos[22].ToString().Trim().ToUpper();
                        else{
                            RowError = true;
                            Errron += "MonedaDR, ";
                        }
                    }
                    if (datos[23] != null){
                        if (!string.IsNullOrEmpty(datos[23].ToString().Trim()))
                            DataRow[23] = datos[23].ToString().Trim();
                        else{
                            RowError = true;
                            Errron += "Tipo de Cambio DR, ";
                        }
                    }
                    if (datos[24] != null){
                        if(!string.IsNullOrEmpty(datos[24].ToString().Trim()))
                            DataRow[24] = datos[24].ToString().Trim();
                    }
                    // Importe Factura is optional, but a value that is present must parse as a
                    // number.
                    if (datos[25] != null){
                        if(!string.IsNullOrEmpty(datos[25].ToString().Trim())){
                            LocalDouble = 0;
                            if (Double.TryParse(datos[25].ToString(), out LocalDouble))
                                DataRow[25] = LocalDouble;
                            else {
                                RowError = true;
                                Errron = "[Error de conversion de Importe factura] " + Errron;
                            }
                        }
                    }
                    if (datos[26] != null) {
                        if (!string.IsNullOrEmpty(datos[26].ToString().Trim())) {
                            LocalDouble = 0;
                            if (Double.TryParse(datos[26].ToString(), out LocalDouble))
                                DataRow[26] = LocalDouble;
                            else {
                                RowError = true;
                                Errron = "[Error de conversion de Importe pagado] " + Errron;
                            }
                        }
                        else {
                            RowError = true;
                            Errron += "Importe Pagado, ";
                        }
                    }
                    // Saldo Factura is optional like Importe Factura, with the same parse check.
                    if (datos[27] != null){
                        if(!string.IsNullOrEmpty(datos[27].ToString().Trim())){
                            LocalDouble = 0;
                            if (Double.TryParse(datos[27].ToString(), out LocalDouble))
                                DataRow[27] = LocalDouble;
                            else {
                                RowError = true;
                                Errron = "[Error de conversion de Saldo factura] "+ Errron;
                            }
                        }
                    }
                    if (datos[28] != null){
                        if(!string.IsNullOrEmpty(datos[28].ToString().Trim()))
                            DataRow[28] = datos[28].ToString().Trim();
                    }
                    if (datos[29] != null){
                        if(!string.IsNullOrEmpty(datos[29].ToString().Trim()))
                            DataRow[29] = datos[29].ToString().Trim();
                    }
                    // Columns 30 to 32 are the source file name, HasError and Observaciones as
                    // laid out in CargarEstructuraTabla.
                    DataRow[30] = archivo;
                    DataRow[31] = RowError;
                    // Dropping the last character removes only the trailing space: "Moneda, "
                    // becomes "Campos requeridos faltantes: Moneda,". The import methods search
                    // this text for "RFC no pertenece a la empresa" to skip foreign rows.
                    DataRow[32] = RowError ? "Campos requeridos faltantes: " + Errron.Substring(0, Errron.Length -1) : "OK";
                    DataRow["NUM_DOC"] = 0;
                    // More than 32 elements means fields 30 and 31 exist: field 30 is stored as
                    // MetodoPago without trimming and field 31 as trimmed Comentarios.
                    if(datos.Length > 32){
                        DataRow["MetodoPago"] = datos[30];
                        if (datos[31] != null){
                            DataRow["Comentarios"] = datos[31].Trim();
                        }
                    }
                    _TablaTemporal.Rows.Add(DataRow);
                    // AcceptChanges after each insert leaves every row in the Unchanged state.
                    _TablaTemporal.AcceptChanges();
                }
                else{
                    // Short lines still get a numbered row with only the file name, HasError true
                    // and "Valores incompletos", which the grid paints red and the import skips.
                    DataRow = _TablaTemporal.NewRow();
                    DataRow[0] = count++;
                    DataRow[30] = archivo;
                    DataRow[31] = true;
                    DataRow[32] = "Valores incompletos";
                    _TablaTemporal.Rows.Add(DataRow);
                    _TablaTemporal.AcceptChanges();
                }

                // Only rows that belong to the company update the file error flag; a foreign row
                // leaves the previous value in place.
                if (PerteneceAEmpresa){
                    if (Convert.ToBoolean(DataRow[31])) //Existierón errores
                        HayErroresArchivo = true;
                    else
                        HayErroresArchivo = false;
                }
            }catch(Exception ex){
                throw new Exception(string.Format("CreateRow: {0}",ex.Message));
            }
        }

        /// <summary>
        /// Saves the rows of TablaTemporal under the current project. DeleteBeforeUpload runs first
        /// for every distinct NoDocumentoPago in the table, and then each row is saved unless it
        /// has errors and its Observaciones mention incomplete values or a foreign RFC; other rows
        /// with errors are saved with HasError set. Cantidad counts the saved rows for the final
        /// message, and the unissued payments report is written before FINISHEDALL when
        /// SavePaymentsNotIssued is set.
        /// </summary>
        private void ImportarDatos(){
            try{
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BEGIN" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere..." });
                int Cantidad = 0;
                int Error = 0; 
                CLS_PagosERP_BAL PagosERPBAL = new CLS_PagosERP_BAL();
                DeleteBeforeUpload();
                foreach (DataRow DataRow in TablaTemporal.Rows){
                    // The progress text shows saved rows against all rows, so with skipped rows it
                    // ends below the total, e.g. "Importando: 8 of 10" when two rows were skipped.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = string.Format("Importando: {0} de {1}",Cantidad,TablaTemporal.Rows.Count) });
                    // Every row built by CreateRow sets HasError, so the conversion never meets a
                    // DBNull.
                    if (Convert.ToBoolean(DataRow["HasError"])){//Se detecto error
                        Error++;
                        if ((DataRow["Observaciones"].ToString().Contains("Valores incompletos") || 
                            DataRow["Observaciones"].ToString().Contains("RFC no pertenece a la empresa"))){
                            continue;
                        }
                    }
                    // GetEntityObject turns the row into the entity passed to Save.
                    PagosERPBAL.Save(PagosERPBAL.GetEntityObject(DataRow));
                    Cantidad++;
                }
                string Mensaje = string.Format("Proceso finalizado {0}Importados: {1}", Environment.NewLine, Cantidad ); 
                if (SavePaymentsNotIssued){
                    GenerateReportNoCRP();
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHEDALL", MssgGral = Mensaje });
            }
            catch (Exception ex){
                // Errors from deletion, saving or the report become an ERROR event carrying
                // MssgGral.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgGral = ex.Message });
            }finally{
                CloseSplash();
            }
        }

        /// <summary>
        /// Multi-company import: for each company with an RFC it switches to that company's
        /// project, selects the table rows whose RFCEmisor equals that RFC, calls
        /// DeleteBeforeUpload and saves the selected rows with the same skip rule as ImportarDatos.
        /// Rows whose RFC matches no company are never saved. This path does not write the unissued
        /// payments report, and the starting project is restored in the finally block.
        /// </summary>
        private void ImportarDatosMultiempresa(){
            string ProjectNowId = PROCNASA.GLOBAL.CONFIG.ProjectCode;
            try{
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BEGIN" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere..." });
                int Cantidad = 0;
                int Error = 0;
                foreach (DataRow Empresa in dtEmpresas.Rows){
                    // Companies whose RFC could not be resolved in CargarEmpresas are skipped.
                    if (Empresa["RFC"] != DBNull.Value && !string.IsNullOrEmpty(Empresa["RFC"].ToString())){
                        VerifySelectProject(Empresa["Proyecto"].ToString());
                        CLS_PagosERP_BAL PagosERPBAL = new CLS_PagosERP_BAL();
                        DataRow[] Rows = TablaTemporal.Select(string.Format("RFCEMISOR = '{0}'", Empresa["RFC"]));
                        if (Rows != null && Rows.Length > 0){
                            DeleteBeforeUpload();
                            // CopyToDataTable builds a separate table from the selected rows.
                            foreach (DataRow DataRow in Rows.CopyToDataTable().Rows){
                                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = string.Format("Importando: {0} de {1}", Cantidad, TablaTemporal.Rows.Count) });
                                if (Convert.ToBoolean(DataRow["HasError"])){//Se detecto error
                                    Error++;
                                    if ((DataRow["Observaciones"].ToString().Contains("Valores incompletos") ||
                                        DataRow["Observaciones"].ToString().Contains("RFC no pertenece a la empresa"))){
                                        continue;
                                    }
                                }
                                PagosERPBAL.Save(PagosERPBAL.GetEntityObject(DataRow));
                                Cantidad++;
                            }
                        }
                    }
                }
                string Mensaje = string.Format("Proceso finalizado {0}Importados: {1}", Environment.NewLine, Cantidad );
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHEDALL", MssgGral = Mensaje });
            }
            catch (Exception ex){
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgGral = ex.Message });
            }finally{
                VerifySelectProject(ProjectNowId);
                CloseSplash();
            }
        }

        /// <summary>
        /// Entry point of the import, called from the import button thread and from the load
        /// methods in automatic mode. An empty or null table ends with a FINISHEDALL message; when
        /// a loaded file had errors an interactive user can cancel, and a cancel returns without
        /// firing any event. A non-empty company table selects the multi-company path.
        /// </summary>
        private void ImportData(){
            try{
                if (TablaTemporal != null && TablaTemporal.Rows.Count > 0){
                    if (ErrorAlCargar){
                        string message = string.Format("Se Detectaron errores en el archivo los cuales se importarán,{0}pero no se visualizarán en el reporte hasta corregirlos.{0}¿Desea Continuar?", Environment.NewLine);
                        // Automatic mode skips the question and always continues.
                        if (!IsAutomatic && MessageBox.Show(message, "Errores Detectados", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.No)
                            return;
                    }
                    if (dtEmpresas != null && dtEmpresas.Rows.Count > 0){
                        ImportarDatosMultiempresa();
                    }else{
                        ImportarDatos();
                    }
                }else{
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHEDALL", MssgGral = "Tabla sin registros favor de cargar primero los datos" });
                }
            }catch(Exception ex){
                throw new Exception(string.Format("ImportData: {0}",ex.Message ));
            }
        }

        /// <summary>
        /// Writes the payments returned by CargarReportePagosNoTimbrados to a text file named after
        /// the company RFC inside the success folder, one '|'-joined line per row. BEGIN and the
        /// final message are fired only outside automatic mode, so a call from ImportarDatos does
        /// not interrupt its own progress flow. Exceptions are rethrown with the method name.
        /// </summary>
        private void GenerateReportNoCRP() {
            try{
                if (!IsAutomatic)
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BEGIN" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = "Obteniendo pagos no emitidos" });
                // The three arguments are passed to the BAL unchanged. A null or empty result ends
                // the method without writing a file; outside automatic mode it sends FINISHEDALL.
                DataTable ReportNotCRP = new CLS_PagosERP_BAL().CargarReportePagosNoTimbrados("", "", "P");
                if (ReportNotCRP == null || ReportNotCRP.Rows.Count <= 0)
                {
                    if (!IsAutomatic)
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHEDALL", MssgGral = "No se encontraron pagos no emitidos" });
                    return;
                }

                // Example: success folder "C:\Out" gives "C:\Out\" followed by the current
                // company's RFC and ".txt".
                string FilePath = $"{CorrectosbuttonEdit.Text}\\{CompanyInfo.Rfc}.txt";
                /// Borramos si existia y creamos nuevamente el archivo
                try{
                    // A previous report of the same name is deleted, and a failed delete is
                    // ignored.
                    if (File.Exists(FilePath)){
                        File.Delete(FilePath);
                    }
                }
                catch { }

                using (StreamWriter file = new StreamWriter(FilePath)){
                    int i = 1;
                    foreach (DataRow item in ReportNotCRP.Rows){
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = string.Format("Guardando registros {0} de {1}", i, ReportNotCRP.Rows.Count) });
                        // DBNull cells join as empty text, so a null field shows as two adjacent
                        // pipes.
                        string Cl = string.Join("|", item.ItemArray);
                        file.WriteLine(Cl);
                        i++;
                    }
                }

                if (!IsAutomatic){
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHEDALL", MssgGral = "Generado correctamente" });
                }
            }catch(Exception ex){
                throw new Exception(string.Format("GenerateReportNoCRP: {0}",ex.Message ));
            }
        }

        /// <summary>
        /// Collects the distinct NoDocumentoPago values of the whole TablaTemporal and calls
        /// DeletePagoByDoctoPago once for each; both import methods call it before any Save, and a
        /// failure is rethrown with the method name and stops the import.
        /// </summary>
        private void DeleteBeforeUpload(){
            try{
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = "Buscando registros a actualizar..." });
                IEnumerable<string> DocumentosPago = TablaTemporal.AsEnumerable().Select(row => row.Field<string>("NoDocumentoPago")).Distinct();
                CLS_PagosERP_BAL PagosERPBAL = new CLS_PagosERP_BAL();
                foreach (string item in DocumentosPago){
                    PagosERPBAL.DeletePagoByDoctoPago(item); 
                }
            }catch(Exception ex){
                throw new Exception(string.Format("DeleteBeforeUpload: {0}",ex.Message ));
            }
            
        }

        /// <summary>
        /// Defines the columns CreateRow fills by index and the grid binds by FieldName, in the
        /// order 0 No through 32 Observaciones, then NUM_DOC, MetodoPago and Comentarios, which are
        /// set by name. Adding a column that already exists throws, so it runs once on each new
        /// DataTable, as the load handlers do.
        /// </summary>
        private void CargarEstructuraTabla(){
            // No, the amount columns and HasError are typed; the rest hold strings, so the parsed
            // doubles are stored as numbers.
            TablaTemporal.Columns.Add("No",typeof(int));
            TablaTemporal.Columns.Add("Version");
            TablaTemporal.Columns.Add("RFCEmisor");
            TablaTemporal.Columns.Add("OrigenComprobante");
            TablaTemporal.Columns.Add("TipoComprobante");
            TablaTemporal.Columns.Add("NoDocumentoPago");
            TablaTemporal.Columns.Add("SeriePago");
            TablaTemporal.Columns.Add("FolioPago");
            TablaTemporal.Columns.Add("UUIDPago");
            TablaTemporal.Columns.Add("ClaveProveedor");
            TablaTemporal.Columns.Add("RFCProveedor");
            TablaTemporal.Columns.Add("RazonSocialProveedor");
            TablaTemporal.Columns.Add("FechaPago");
            TablaTemporal.Columns.Add("FormaPago");
            TablaTemporal.Columns.Add("Moneda");
            TablaTemporal.Columns.Add("TipoCambio", typeof(Double));
            TablaTemporal.Columns.Add("MontoPago",typeof(Double));
            TablaTemporal.Columns.Add("FechaRegistro");
            TablaTemporal.Columns.Add("SerieFactura");
            TablaTemporal.Columns.Add("FolioFactura");
            TablaTemporal.Columns.Add("UUIDFactura");
            TablaTemporal.Columns.Add("FechaFacturacion");
            TablaTemporal.Columns.Add("MonedaDR");
            TablaTemporal.Columns.Add("TipoCambioDR", typeof(Double));
            TablaTemporal.Columns.Add("Parcialidad");
            TablaTemporal.Columns.Add("ImporteFactura",typeof(Double));
            TablaTemporal.Columns.Add("ImportePagado",typeof(Double));
            TablaTemporal.Columns.Add("SaldoFactura",typeof(Double));
            TablaTemporal.Columns.Add("Departamento");
            TablaTemporal.Columns.Add("ReferenciaERP");
            TablaTemporal.Columns.Add("NombreArchivoOrigen");
            TablaTemporal.Columns.Add("HasError", typeof(Boolean));
            TablaTemporal.Columns.Add("Observaciones");
            TablaTemporal.Columns.Add("NUM_DOC", typeof(int));
            TablaTemporal.Columns.Add("MetodoPago");
            TablaTemporal.Columns.Add("Comentarios");
        }

        /// <summary>
        /// Moves a processed file into a dated subfolder "TXT_" plus year, month and day of the
        /// output folder, padding month and day to two digits (month 3 becomes "03"). An existing
        /// file of the same name in that subfolder is replaced, and if the move throws the file is
        /// copied instead, leaving the source in place. Any exception in the method is swallowed,
        /// so a failed move leaves the file where it was.
        /// </summary>
        public void MoverArchivo(string OutputDirectory, string fullFileName) {
            string LocalPathOrigin = "";
            string LocalPathDestination = "";
            string LocalDestinationPath = "";
            try{
                if ((!string.IsNullOrEmpty(OutputDirectory)) && (!string.IsNullOrEmpty(fullFileName))){
                    // The file name is the text after the last backslash of the full path.
                    LocalPathOrigin = fullFileName.Split('\\').Last();
                    if (OutputDirectory.Trim() != string.Empty){
                        LocalPathDestination = Path.Combine(OutputDirectory, "TXT_" + DateTime.Today.Year.ToString() + 
                            DateTime.Today.Month.ToString().PadLeft(2, Convert.ToChar("0")) +
                            DateTime.Today.Day.ToString().PadLeft(2, Convert.ToChar("0")));
                    }
                    if (!Directory.Exists(LocalPathDestination))
                        Directory.CreateDirectory(LocalPathDestination);
                    LocalDestinationPath = Path.Combine(LocalPathDestination, LocalPathOrigin);
                    if (File.Exists(fullFileName)){
                        if (File.Exists(LocalDestinationPath)) //Chequeo que no exista el archivo en el destino para eliminarlo y mandar el mas actual
                            File.Delete(LocalDestinationPath);
                        try{
                            File.Move(fullFileName, LocalDestinationPath);
                        }
                        catch{
                            File.Copy(fullFileName, LocalDestinationPath);
                        }
                    }
                }
            }catch(Exception){
                
            }
        }

        /// <summary>
        /// Sets the view's print options (which stay changed afterwards), fits the columns and
        /// exports the grid in the format given by the file extension, .xls, .xlsx or .pdf. The
        /// Observaciones column is shown only while the export runs. A file that exists afterwards
        /// is opened with its associated program; otherwise an error is shown, and the completion
        /// message appears in both cases.
        /// </summary>
        private void ExportToExceltoPdf(string FileName, GridView DataView, GridControl GridC,bool AutoSize) {
            string Extencion = new FileInfo(FileName).Extension;
            DataView.OptionsPrint.PrintFooter = false;
            DataView.OptionsPrint.PrintPreview = true;
            DataView.OptionsPrint.PrintDetails = true;
            DataView.OptionsPrint.UsePrintStyles = false;
            DataView.OptionsPrint.AutoWidth = AutoSize;
            DataView.OptionsPrint.ExpandAllDetails = true;
            DataView.OptionsPrint.ExpandAllGroups = true;
            DataView.OptionsBehavior.AutoPopulateColumns = true;
            DataView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat;
            DataView.BestFitColumns();
            XlsxExportOptions optionsFormat = new XlsxExportOptions(DevExpress.XtraPrinting.TextExportMode.Text);
            optionsFormat.ExportMode = XlsxExportMode.SingleFile;

            DataView.Columns["Observaciones"].Visible = true;//Temporal para realizar la exportación
            switch(Extencion){
                case ".xls":
                    GridC.ExportToXls(FileName);
                    break;
                case ".xlsx":
                    GridC.ExportToXlsx(FileName);
                    break;
                case ".pdf":
                    GridC.ExportToPdf(FileName);
                    break;
               
            }
            DataView.Columns["Observaciones"].Visible = false;//Se cierra la visivilidad de la columna
            if (File.Exists(FileName)){
                try{
                    System.Diagnostics.Process.Start(FileName);
                }
                catch{
                    MessageBox.Show("El archivo no se pudo abrir." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            else{
                MessageBox.Show("El archivo no se pudo guardar." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK);
        }

        /// <summary>
        /// Reads EmpresasAuditaNETConfig.xml from the current directory and returns its Sucursal
        /// table with an added RFC column. For each row it switches to the row's Proyecto and
        /// stores that project's company RFC, leaving the cell empty when no company with a
        /// positive Id is found. It returns null when the file is missing or the data set holds
        /// fewer than two tables or an empty Sucursal table, and it always switches back to the
        /// starting project.
        /// </summary>
        public DataTable CargarEmpresas(){
            string ProjectNowId = PROCNASA.GLOBAL.CONFIG.ProjectCode;
            try{
                DataTable dtEmpresa = new DataTable();
                string FileConfig = string.Format("{0}\\EmpresasAuditaNETConfig.xml",Environment.CurrentDirectory);
                if (!File.Exists(FileConfig))
                {
                    return null;
                }

                DataSet dsDatos = new DataSet();
                dsDatos.ReadXml(FileConfig);

                // The added RFC column is what CreateRow filters and ImportarDatosMultiempresa
                // matches on.
                if (dsDatos != null && dsDatos.Tables.Count > 1 && dsDatos.Tables["Sucursal"].Rows.Count > 0){
                    // Añadir columna RFC
                    dsDatos.Tables["Sucursal"].Columns.Add("RFC", typeof(string));
                    CLS_CompaniaInfo CompanyInfo;
                    foreach (DataRow Company in dsDatos.Tables["Sucursal"].Rows){
                        VerifySelectProject(Company["Proyecto"].ToString());
                        CompanyInfo = new CLS_CompaniaBAL().GetCompaniaInfo();
                        if (CompanyInfo != null && CompanyInfo.Id > 0){
                            Company["RFC"] = CompanyInfo.Rfc;
                        }
                    } 
                    return dsDatos.Tables["Sucursal"];
                }
                return null;
                
            }catch(Exception ex){
                throw new Exception(string.Format("LoadEmpresas: {0}",ex.Message));
            } finally{
                VerifySelectProject(ProjectNowId);
            }
        }

        /// <summary>
        /// Makes the given project current by loading its settings into the global configuration.
        /// The project is looked up locally and, failing that, through the license web service; if
        /// neither has it, or if the resulting system connection cannot be opened, a message is
        /// shown and the whole process exits. Every business-layer call made after it runs against
        /// the connection strings built here.
        /// </summary>
        private void VerifySelectProject(string ProjectId){
            // Convert.ToInt32 throws on a non-numeric project id, and callers wrap that in their
            // own error messages.
            CLS_ProjectInfo ProjectInfo = new CLS_Project().GetProjectFromSys(Convert.ToInt32(ProjectId));
            if (ProjectInfo == null){
                using (CoreFoundation.MinetraLicenseService.Service WS = new CoreFoundation.MinetraLicenseService.Service())
                {
                    WS.AuthSoapHdValue = new CoreFoundation.MinetraLicenseService.AuthSoapHd()
                    {
                        UserName = PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("<LICENSE_SERVICE_USER_ENCRYPTED>")),
                        Password = PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("<LICENSE_SERVICE_PASSWORD_ENCRYPTED>"))
                    };
                    var ProjectInfoBase = WS.GetProject(Convert.ToInt32(ProjectId));
                    if (ProjectInfoBase == null){
                        MessageBox.Show(string.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", ProjectId));
                        Environment.Exit(0);
                        return;
                    }
                    else {
                        ProjectInfo = new CLS_ProjectInfo();
                        ProjectInfo.EstuderDatabase = ProjectInfoBase.EstuderDatabsase;
                        ProjectInfo.PasswordDatabase = ProjectInfoBase.PasswordDatabase;
                        ProjectInfo.EbookDatabase = ProjectInfoBase.EbookDatabase;
                        ProjectInfo.PasswordPassword = ProjectInfoBase.PasswordPassword;
                        ProjectInfo.ConfigurationName = ProjectInfoBase.ConfigurationName;
                        ProjectInfo.PasswordServer = ProjectInfoBase.PasswordServer;
                        ProjectInfo.PasswordUser = ProjectInfoBase.PasswordUser;
                        // Projects obtained from the service get serial 0 and an empty license
                        // serial, so LicenseCode becomes "0".
                        ProjectInfo.IdSerial = 0;
                        ProjectInfo.Id = ProjectInfoBase.Id;
                        ProjectInfo.LicenseObjectId = ProjectInfoBase.LicenseObjectId;
                        ProjectInfo.LicenseSerial = string.Empty;
                    }
                    
                }
            }
            GLOBAL.CONFIG.DbEstuder = ProjectInfo.EstuderDatabase;
            GLOBAL.CONFIG.DbPass = ProjectInfo.PasswordDatabase;
            GLOBAL.CONFIG.DbSystem = ProjectInfo.EbookDatabase;
            GLOBAL.CONFIG.Password = ProjectInfo.PasswordPassword;
            GLOBAL.CONFIG.ProjectName = ProjectInfo.ConfigurationName;
            GLOBAL.CONFIG.Server = ProjectInfo.PasswordServer;
            GLOBAL.CONFIG.Username = ProjectInfo.PasswordUser;
            GLOBAL.CONFIG.LicenseCode = ProjectInfo.IdSerial.ToString();
            GLOBAL.CONFIG.ProjectCode = ProjectInfo.Id.ToString();
            GLOBAL.CONFIG.LicenseObjectId = ProjectInfo.LicenseObjectId;
            GLOBAL.CONFIG.LicenseSerial = ProjectInfo.LicenseSerial;
            // A non-empty user gives SQL logins, e.g. "server=S;uid=u;pwd=p;database=D"; an empty
            // user gives integrated security strings for the same three databases.
            if (!string.IsNullOrEmpty(GLOBAL.CONFIG.Username)){
                GLOBAL.CONFIG.SystemConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", new string[] { GLOBAL.CONFIG.Server.ToString().Trim(), GLOBAL.CONFIG.Username.ToString().Trim(), GLOBAL.CONFIG.Password.ToString().Trim(), GLOBAL.CONFIG.DbSystem.ToString().Trim() });
                GLOBAL.CONFIG.PassConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", new string[] { GLOBAL.CONFIG.Server.ToString().Trim(), GLOBAL.CONFIG.Username.ToString().Trim(), GLOBAL.CONFIG.Password.ToString().Trim(), GLOBAL.CONFIG.DbPass.ToString().Trim() });
                GLOBAL.CONFIG.EstuderConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", new string[] { GLOBAL.CONFIG.Server.ToString().Trim(), GLOBAL.CONFIG.Username.ToString().Trim(), GLOBAL.CONFIG.Password.ToString().Trim(), GLOBAL.CONFIG.DbEstuder.ToString().Trim() });
            }
            else{
                GLOBAL.CONFIG.SystemConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", new string[] { GLOBAL.CONFIG.DbSystem.ToString().Trim(), GLOBAL.CONFIG.Server.ToString().Trim() });
                GLOBAL.CONFIG.PassConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", new string[] { GLOBAL.CONFIG.DbPass.ToString().Trim(), GLOBAL.CONFIG.Server.ToString().Trim() });
                GLOBAL.CONFIG.EstuderConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", new string[] { GLOBAL.CONFIG.DbEstuder.ToString().Trim(), GLOBAL.CONFIG.Server.ToString().Trim() });
            }
            // The fixed mapping is: CONN_STRING_SIST takes the Estuder string, CONN_STRING_PASS
            // the Pass string and CONN_STRING_BOOK the System string.
            GLOBAL.CONFIG.CONN_STRING_SIST = GLOBAL.CONFIG.EstuderConnectionString;
            GLOBAL.CONFIG.CONN_STRING_PASS = GLOBAL.CONFIG.PassConnectionString;
            GLOBAL.CONFIG.CONN_STRING_BOOK = GLOBAL.CONFIG.SystemConnectionString;
            GLOBAL.CONFIG.CLAVE_SISTEMA = AuditaNET.WinForms.Properties.Resources.ProgramName;
            // Validamos la conexion sea exitosa
            if (!SqlHelper.VerifyDatabaseConnection(GLOBAL.CONFIG.SystemConnectionString)){
                MessageBox.Show(string.Format("No fue posible contectarse al proyecto especificado: {0}", ProjectId));
                // Environment.Exit ends the whole process, including when this runs on a worker
                // thread in the middle of a multi-company loop.
                Environment.Exit(0);
                return;
            }
                

        }

        #region Eventos
        /// <summary>
        /// Exports the grid to an .xlsx file the user picks; bEnableEvents is cleared while the
        /// handler runs, so repeated clicks are ignored until it finishes.
        /// </summary>
        private void ExcelBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e) {
            try {
                if (bEnableEvents){
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    using (SaveFileDialog SFD = new SaveFileDialog()) {
                        // The filter offers only .xlsx, which selects the ExportToXlsx branch of
                        // ExportToExceltoPdf.
                        SFD.Filter = "Excel (2010) (.xlsx)|*.xlsx";
                        if (SFD.ShowDialog() != DialogResult.Cancel) {
                            ExportToExceltoPdf(SFD.FileName, LayoutGridView, LayoutGridControl,false);
                        }
                    }
                }
            }catch(Exception ex){
                MessageBox.Show(string.Format("ExportarbarButtonItem_ItemClick: {0}", ex.Message));
            }finally{
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }
        /// <summary>
        /// Opens the configuration form modally and, once it closes, reloads the saved folders into
        /// the three path boxes.
        /// </summary>
        private void SettingbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e) {
            if (bEnableEvents){
                try {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    xERP110010 ConfigForm = new xERP110010();
                    ConfigForm.ShowDialog();
                    ConfigInfo = ConfigBAL.GetEntityObjectTopOne();
                    if(ConfigInfo != null){
                        TxtbuttonEdit.Text = ConfigInfo.TxtPath;
                        CorrectosbuttonEdit.Text = ConfigInfo.ExitososPath;
                        ErrorbuttonEdit.Text = ConfigInfo.ErroresPath;
                    }
                }catch (Exception ex) {
                    MessageBox.Show(string.Format("SettingbarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }finally{
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }
        /// <summary>
        /// Initialises the form in a fixed order: configuration and folders, the background
        /// callback, the splash, the current company, optional buttons, the company table, and
        /// finally the automatic load. An exception at any step shows a message and skips the
        /// remaining steps, so, for example, a missing company stops the automatic load too.
        /// </summary>
        private void xERP120010_Load(object sender, EventArgs e) {
            try{
                FormNameBarStaticItem.Caption = this.Name;
                ConfigBAL = new CLS_ConfigERP_BAL();
                ConfigInfo = ConfigBAL.GetEntityObjectTopOne();
                if(ConfigInfo != null){
                    TxtbuttonEdit.Text = ConfigInfo.TxtPath;
                    CorrectosbuttonEdit.Text = ConfigInfo.ExitososPath;
                    ErrorbuttonEdit.Text = ConfigInfo.ErroresPath;
                }
                // The callback must exist before any button starts a thread, since every worker
                // method reports through it.
                CallBack = new CLS_BackgroundCallBack();
                CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(CallBack_GralCallBack);
                
                LoadingSplash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.ProgressBar, DevExpress.Utils.HorzAlignment.Default);
                CompanyBAL = new CLS_CompaniaBAL();
                CompanyInfo = CompanyBAL.GetCompaniaInfo();
                // A null company here throws and ends Load through the catch.
                CompanyLabelControl.Text = $"{CompanyInfo.Rfc} - {GLOBAL.CONFIG.ProjectName}";
                if (SavePaymentsNotIssued){
                    NoCRPBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always;
                }

                if (Multiempresa){
                    // Companies are loaded before the automatic click so the multi-company load
                    // already sees them.
                    dtEmpresas = CargarEmpresas();
                }
                if (IsAutomatic){
                    // PerformClick raises the same ItemClick handler a user click would.
                    CargarbarButtonItem.PerformClick();
                }
            }catch(Exception ex){
                MessageBox.Show(string.Format("xERP120010_Load: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

        }

        /// <summary>
        /// Lets the user pick the input folder; the shared folderBrowserDialog1 keeps the last
        /// selection, and the handler only changes the text box.
        /// </summary>
        private void TxtbuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e) {
            if (bEnableEvents){
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try{
                    if (folderBrowserDialog1.ShowDialog() == DialogResult.OK){
                        TxtbuttonEdit.Text = folderBrowserDialog1.SelectedPath;
                    }
                }
                catch (Exception ex){
                    MessageBox.Show(string.Format("TxtbuttonEdit_ButtonClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally{
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Picks the folder for successfully imported files in the same way as the input folder.
        /// </summary>
        private void CorrectosbuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e) {
            if (bEnableEvents){
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try{
                    if (folderBrowserDialog1.ShowDialog() == DialogResult.OK){
                        CorrectosbuttonEdit.Text = folderBrowserDialog1.SelectedPath;
                    }
                }catch(Exception ex){
                    MessageBox.Show(string.Format("CorrectosbuttonEdit_ButtonClick: {0}",ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }finally{
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Picks the folder for files with errors in the same way as the input folder.
        /// </summary>
        private void ErrorbuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e) {
            if (bEnableEvents){
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try{
                    if (folderBrowserDialog1.ShowDialog() == DialogResult.OK){
                        ErrorbuttonEdit.Text = folderBrowserDialog1.SelectedPath;
                    }
                }catch(Exception ex){
                    MessageBox.Show(string.Format("ErrorbuttonEdit_ButtonClick: {0}",ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }finally{
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Starts a load from the input folder: it creates a fresh table, clears the load error
        /// flag, builds the columns, unbinds the grid and runs CargarDatos or
        /// CargarDatosMultiempresa on a thread. In multi-company mode with no companies nothing is
        /// started and no message is shown.
        /// </summary>
        private void CargarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e) {
            
            string filesPath;
            try{
                TablaTemporal = new DataTable();
                ErrorAlCargar = false;
                CargarEstructuraTabla();
                LayoutGridControl.DataSource = null;
                filesPath = TxtbuttonEdit.Text;
                if (Multiempresa){
                    if (dtEmpresas != null && dtEmpresas.Rows.Count > 0){
                        CallBack.RunMethod(new System.Threading.Thread(() => { CargarDatosMultiempresa(filesPath, TablaTemporal); }));
                    }
                }else{
                    CallBack.RunMethod(new System.Threading.Thread(() => { CargarDatos(filesPath, TablaTemporal); }));
                }
            }catch(Exception ex){
                MessageBox.Show(string.Format("CargarbarButtonItem_ItemClick: {0}",ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Runs ImportData on a background thread; the progress and the result arrive through the
        /// callback events.
        /// </summary>
        private void ImportarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e) {
            try{
                if (bEnableEvents){
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    CallBack.RunMethod(new System.Threading.Thread(() => { ImportData(); }));
                }
            }catch(Exception ex){
                MessageBox.Show(string.Format("ImportarbarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }finally{
                Cursor = Cursors.Default;
                bEnableEvents = true;
            }
        }

        /// <summary>
        /// Lets the user pick one or more .txt or Excel files and loads them like the folder load,
        /// passing the paths joined with '|'. Cancelling the dialog leaves the fresh, empty table
        /// unbound, and in multi-company mode with no companies a message is shown instead.
        /// </summary>
        private void LoadFileBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e){
            string[] FilePath;
            try{
                TablaTemporal = new DataTable();
                ErrorAlCargar = false;
                CargarEstructuraTabla();
                LayoutGridControl.DataSource = null;
                FilePath = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_FileAccess.PerformOpenFileDialog("Cargar archivos", "Archivo txt (*.txt)|*.txt|Archivo Excel (*.xls,*.xlsx)|*.xls;*.xlsx", ".txt", true);
                if(FilePath != null && FilePath.Length > 0){
                    Console.WriteLine(string.Join("|", FilePath));
                    if (Multiempresa){
                        if (dtEmpresas != null && dtEmpresas.Rows.Count > 0){
                            CallBack.RunMethod(new System.Threading.Thread(() => { CargarDatosMultiempresa(string.Join("|", FilePath), TablaTemporal); }));
                        }else{
                            MessageBox.Show("No se encontrarón Empresas configuradas", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }else{
                        CallBack.RunMethod(new System.Threading.Thread(() => { CargarDatos(string.Join("|", FilePath), TablaTemporal, true); }));
                    }
                } 
            }catch(Exception ex){
                MessageBox.Show(string.Format("ImportarbarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Colours data rows by validation result: red for short lines ("Valores incompletos"),
        /// yellow for any other error and the default for valid rows. Group rows return null for
        /// HasError, which converts to false and leaves them uncoloured; HighPriority makes these
        /// colours take precedence over the view's other appearance settings.
        /// </summary>
        private void gridView1_RowStyle(object sender, RowStyleEventArgs e) {
            Boolean HasError = Convert.ToBoolean(LayoutGridView.GetRowCellValue(e.RowHandle, "HasError"));
            string Observaciones = Convert.ToString(LayoutGridView.GetRowCellValue(e.RowHandle, "Observaciones"));
            if (HasError){
                if (Observaciones == "Valores incompletos"){
                    e.Appearance.BackColor = System.Drawing.Color.Red;
                }else e.Appearance.BackColor = System.Drawing.Color.Yellow;
            }
            e.HighPriority = true;
        }
        #endregion

        #region Eventos de CallBack
        /// <summary>
        /// Turns the StepCustom codes fired by the worker methods into UI actions; unknown codes
        /// are ignored. BEGIN blocks events and shows the splash, SHOWSPLASH updates its text,
        /// REFRESHSOURCE binds the loaded table to the grid, FINISHED ends a load, and ERROR or
        /// FINISHEDALL end a run, closing the form in automatic mode.
        /// </summary>
        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e) {
            try{
                switch (e.Response.StepCustom) {
                    case "BEGIN":
                        bEnableEvents = false;
                        LoadingSplash.Show();
                        break;
                    case "SHOWSPLASH":
                        LoadingSplash.SetCaption(e.Response.MssgGral);
                        LoadingSplash.SetDescription(e.Response.MssgDet);
                        break;
                    case "REFRESHSOURCE":
                        LayoutGridControl.DataSource = e.Response.TableValue;
                        LayoutGridControl.Refresh();
                        break;
                    case "ERROR":
                        bEnableEvents = true;
                        LoadingSplash.Hide();
                        if (!IsAutomatic){
                            // The load methods put their text in MssgError and the import methods
                            // in MssgGral, so whichever is set is shown.
                            MessageBox.Show(string.Format("El proceso termino con errores: {0}", string.IsNullOrEmpty(e.Response.MssgError) ? e.Response.MssgGral : e.Response.MssgError), "Error", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                        else
                            this.Close();
                        break;
                    case "FINISHED":
                        bEnableEvents = true;
                        LoadingSplash.Hide();
                        if (!IsAutomatic)
                            MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                    case "FINISHEDALL":

                        bEnableEvents = true;
                        if (SaveLog){
                            // The log is written before the form closes in automatic mode, so the
                            // exported grid still holds the imported rows.
                            SaveLogToFile();
                        }
                        LoadingSplash.Hide();
                        if (!IsAutomatic)
                            MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        else
                            this.Close();
                        break;
                    default:
                        break;
                }
            }catch(Exception ex){
                MessageBox.Show(string.Format("CallBack_GralCallBack: {0}",ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Exports the grid, as displayed, to "Pagos ERP\Log" under the current directory with a
        /// file name built from the time down to the second, e.g. "20240101093005.xls"; a log from
        /// the same second replaces the earlier one. Any failure is ignored, so logging never
        /// interrupts the import flow.
        /// </summary>
        private void SaveLogToFile() {
            try{
                string path = "Pagos ERP\\Log";
                string filename = $"{Path.Combine(path, DateTime.Now.ToString("yyyyMMddHHmmss"))}.xls";
                if (!Directory.Exists(path))
                    Directory.CreateDirectory(path);
                if (File.Exists(filename)) {
                    File.Delete(filename);
                }

                LayoutGridView.OptionsPrint.PrintFooter = false;
                LayoutGridView.OptionsPrint.UsePrintStyles = false;
                LayoutGridView.OptionsPrint.AutoWidth = AutoSize;
                LayoutGridView.OptionsPrint.ExpandAllDetails = true;
                LayoutGridView.OptionsPrint.ExpandAllGroups = true;
                LayoutGridView.OptionsBehavior.AutoPopulateColumns = true;
                LayoutGridView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat;
                XlsExportOptionsEx xlsExportOptions1 = new XlsExportOptionsEx();
                xlsExportOptions1.ExportType = DevExpress.Export.ExportType.WYSIWYG;
                LayoutGridControl.ExportToXls(filename, xlsExportOptions1);
            }
            catch {
            }

        }
        #endregion

        #endregion

        private void RibbonControl_Click(object sender, EventArgs e) {

        }

        /// <summary>
        /// Builds a WHERE fragment comparing every non-empty column of the row except
        /// NombreArchivoOrigen and No, doubling single quotes in the values. Typed columns are
        /// compared as their text, so HasError gives HasError = 'False' and NUM_DOC gives NUM_DOC =
        /// '0'. Example: Version "1.0" and Moneda "MXN" give " Version = '1.0'  and  Moneda = 'MXN'
        /// "; a row with no values gives an empty string.
        /// </summary>
        public string GetQuery(DataRow Row) {
            try{
                string WhereSQL = string.Empty;
                foreach (DataColumn column in Row.Table.Columns){
                    if (column.ColumnName.Equals("NombreArchivoOrigen") || column.ColumnName.Equals("No"))
                        continue;
                    if (!string.IsNullOrWhiteSpace(Row[column.ColumnName].ToString())){
                        WhereSQL += WhereSQL.Length > 0 ? " and " : "";
                        WhereSQL += string.Format(" {0} = '{1}' ", column.ColumnName, Row[column.ColumnName].ToString().Replace("'", "''"));
                    }
                }
                return WhereSQL;
            }catch(Exception ex){
                throw new Exception(string.Format("GetQuery: {0}",ex.Message));
            }
        }

        /// <summary>
        /// Runs GenerateReportNoCRP on a background thread, whose BEGIN, SHOWSPLASH and FINISHEDALL
        /// events drive the splash; the catch here sees only errors raised while starting that
        /// thread.
        /// </summary>
        private void NoCRPBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e) {
            try{
                CallBack.RunMethod(new System.Threading.Thread(() => { GenerateReportNoCRP(); }));
            }catch(Exception ex){
                throw new Exception(string.Format("NoCRPBarButtonItem_ItemClick: {0}",ex.Message ));
            }
        }
    }
}
