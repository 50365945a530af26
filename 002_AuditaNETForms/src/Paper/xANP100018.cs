/*
 * Loads a contacts or suppliers spreadsheet chosen by the user, checks its headers and previews it
 * in the grid. On request it replaces the matching database table with those rows. Each load
 * handler sends the file through GetExcel, which first has Excel (through COM interop) write a
 * bordered temporary copy in BorderTemp, then reads every worksheet of that copy with ClosedXML
 * into one DataTable per sheet; the handlers use only the first table. FileDocType and
 * TableContactos or TableProveedores hold what was loaded until the import handler reads them, and
 * a successful import resets them. A separate button reclassifies the stored suppliers by tax-ID
 * pattern and saves each one back.
 */
using System;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using ClosedXML.Excel;
using DevExpress.Data;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid.Views.Base;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper.Catalogos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.Catalogos;
using LORVAVEX.MINETRA.WinForms;
using Excel = Microsoft.Office.Interop.Excel;
using ExcelApp = Microsoft.Office.Interop.Excel.Application;

namespace AuditaNET.Forms.Paper
{
    public partial class xANP100018 : eBookGeneralRibbonForm
    {
        #region Enums
        /// <summary>
        /// Records which kind of file is loaded; VACIO is the first member and so the default value
        /// of FileDocType, meaning nothing is ready to import when the form opens.
        /// </summary>
        private enum DocType
        {
            VACIO,
            CONTACTOS,
            PROVEEDORES
        }
        #endregion

        #region Variables
        /// <summary>
        /// Set to CONTACTOS or PROVEEDORES only after a file passes its header check, and back to
        /// VACIO after a failed check or a finished import; ImportarbarButton_ItemClick reads it to
        /// choose the import routine.
        /// </summary>
        private DocType FileDocType;
        private CLS_Paper_BAL PaperBAL = new();
        /// <summary>
        /// Serves both as the list of required headers, matched by name without trimming, and as
        /// the column order the import maps by index: entry 0 feeds NivelDeEscalacion, entry 1
        /// ProfitCenterMX20, and so on, so reordering the array changes the mapping. The third name
        /// begins with a space, so the sheet's header must too.
        /// </summary>
        private readonly string[] DocColumnsContactos = {"Nivel de escalación", "Profit Center MX20", " Profit Center MX16", "Planta", "Contacto", "Telefono", "Correo" };
        /// <summary>
        /// Same role for supplier files: index 0 (Vendor) is padded by IsNum_NumeroProveedor, and
        /// index 7 (Tax Number 1) is stored as text and also feeds the RFC classification.
        /// </summary>
        private readonly string[] DocColumnsProveedores = {"Vendor", "Country", "Name", "Name 2", "City", "Postal Code", "Street", "Tax Number 1", "Tax Number 2", "Telephone 1", "VAT Reg. No.", "Email" };
        /// <summary>
        /// Holds the first sheet of the last contacts file that was loaded; it is set to null after
        /// a successful import.
        /// </summary>
        private DataTable TableContactos;
        /// <summary>
        /// Holds either the first sheet of a supplier file or, after the verify button is clicked,
        /// the rows read back from the database.
        /// </summary>
        private DataTable TableProveedores;
        /// <summary>
        /// Number of supplier rows handled so far in the current import, shown in the wait form; it
        /// is reset at the start of each import.
        /// </summary>
        private int ContadorImportacionProveedorres;
        #endregion

        #region Constructor and Load
        public xANP100018()
        {
            InitializeComponent();
        }
        private void xANP100018_Load(object sender, EventArgs e)
        {

        }
        #endregion

        #region Methods
        /// <summary>
        /// Evento para cargar el archivo excel de contatos
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ContactobarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Any failure while reading or checking the file, including one rethrown by GetExcel,
            // ends in this catch with a generic message; the finally block closes the wait form
            // only if it is showing.
            try
            {
                //Obtención del archivo
                OpenFileDialog FileDialog = new()
                {
                    Filter = "EXCEL|*.xlsx"
                };
                if (FileDialog.ShowDialog() == DialogResult.OK)
                {
                    //Mostrar mensaje de espera
                    if (!splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.ShowWaitForm();
                    }
                    splashScreenManager1.SetWaitFormCaption("Por favor espere...");

                    //Limpiar vista previa
                    ClearPreviewGrid();

                    //Obtener información del archivo
                    FileTextEdit.Text = FileDialog.FileName;
                    // GetExcel rebuilds the full path from these two parts and creates its
                    // temporary copy in the same folder as the chosen file.
                    string strFileName = Path.GetFileName(FileDialog.FileName);
                    string strPath = Path.GetDirectoryName(FileDialog.FileName);

                    //Obtener dataset del archivo excel
                    DataSet DatasetExcel = GetExcel(FileDialog.FileName, strPath, strFileName);
                    // GetExcel adds one table per worksheet, so only the first worksheet is
                    // checked and previewed; any other sheets are ignored.
                    if (DatasetExcel.Tables.Count > 0)
                    {
                        TableContactos = DatasetExcel.Tables[0];

                        //Verificar que la tabla tenga las propiedades indicadas. En caso contrario, imprimir mensaje de error y hacer return;
                        if (VerifyTableContactos(TableContactos))
                        {
                            // The data is marked as contacts only after every required header is
                            // present, and that is what enables the import button's work.
                            FileDocType = DocType.CONTACTOS;
                            // The grid builds its columns from the bound table, so
                            // SetupPreviewGridContactos must run after DataSource is set, or its
                            // lookups by column name would find no column.
                            PreviewGridControl.DataSource = TableContactos;
                            SetupPreviewGridContactos();
                        }
                        else
                        {
                            FileDocType = DocType.VACIO;
                            _ = MessageBox.Show("La estructura de la tabla del archivo (.xlsx) no coincide con el formato requerido", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    }
                    else
                    {
                        _ = MessageBox.Show("No se ha encontrado alguna tabla para procesar", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    }

                }
                FileDialog.Dispose();
            }
            catch
            {
                _ = MessageBox.Show("No ha sido posible cargar el archivo .xlsx", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            finally
            {
                //Mostrar mensaje de espera
                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                }
            }
        }

        /// <summary>
        /// Evento para cargar el archivo excel de proveedores
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ProveedoresbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {

            // Mirrors the contacts handler but checks supplier headers and stores the table in
            // TableProveedores; because ClearPreviewGrid runs first, loading one kind of file
            // replaces the preview of the other.
            try
            {
                //Obtención del archivo
                OpenFileDialog FileDialog = new()
                {
                    Filter = "EXCEL|*.xlsx"
                };
                if (FileDialog.ShowDialog() == DialogResult.OK)
                {
                    //Mostrar mensaje de espera
                    if (!splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.ShowWaitForm();
                    }
                    splashScreenManager1.SetWaitFormCaption("Por favor espere...");

                    //Limpiar vista previa
                    ClearPreviewGrid();

                    //Obtener información del archivo
                    FileTextEdit.Text = FileDialog.FileName;
                    string strFileName = Path.GetFileName(FileDialog.FileName);
                    string strPath = Path.GetDirectoryName(FileDialog.FileName);

                    //Obtener dataset del archivo excel
                    DataSet DatasetExcel = GetExcel(FileDialog.FileName, strPath, strFileName);
                    if (DatasetExcel.Tables.Count > 0)
                    {
                        TableProveedores = DatasetExcel.Tables[0];

                        //Verificar que la tabla tenga las propiedades indicadas. En caso contrario, imprimir mensaje de error y hacer return;
                        if (VerifyTableProveedores(TableProveedores))
                        {
                            FileDocType = DocType.PROVEEDORES;
                            PreviewGridControl.DataSource = TableProveedores;
                            SetupPreviewGridProveedores();
                        }
                        else
                        {
                            FileDocType = DocType.VACIO;
                            _ = MessageBox.Show("La estructura de la tabla del archivo (.xlsx) no coincide con el formato requerido", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    }
                    else
                    {
                        _ = MessageBox.Show("No se ha encontrado alguna tabla para procesar", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    }

                }
                FileDialog.Dispose();
            }
            catch
            {
                _ = MessageBox.Show("No ha sido posible cargar el archivo .xlsx", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            finally
            {
                //Mostrar mensaje de espera
                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                }
            }
        }

        /// <summary>
        /// Evento para empezar a importar la información seleccionada
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ImportarbarButton_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // FileDocType stays VACIO until a file passes its header check and returns to
                // VACIO after an import, so this check also blocks a second import of the same
                // data.
                if (FileDocType != DocType.VACIO)
                {
                    // For a supplier file the prompt reads "Importar Proveedores?"; choosing No
                    // leaves the loaded data in place for a later click.
                    if (MessageBox.Show(string.Format("Importar {0}?", FileDocType == DocType.CONTACTOS ? "Contactos" : "Proveedores"), "Importar", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                    {
                        //Mostrar mensaje de espera
                        if (!splashScreenManager1.IsSplashFormVisible)
                        {
                            splashScreenManager1.ShowWaitForm();
                        }
                        splashScreenManager1.SetWaitFormCaption("Por favor espere...");

                        // Exceptions from either import propagate to the catch below, which shows
                        // their message prefixed with this handler's name; FileDocType and the
                        // loaded table are then left as they were.
                        switch (FileDocType)
                        {
                            case DocType.CONTACTOS:
                                ImportContactos();
                                break;
                            case DocType.PROVEEDORES:
                                ImportProveedores();
                                break;
                        }
                    }
                }
                else
                {
                    _ = MessageBox.Show("No hay información para importar", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }

            }
            catch (Exception ex)
            {
                _ = MessageBox.Show(string.Format("ImportarbarButton_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            finally
            {
                //Mostrar mensaje de espera
                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                }
            }
        }

        /// <summary>
        /// Importar contactos
        /// </summary>
        /// <exception cref="Exception"></exception>
        private void ImportContactos()
        {
            // Existing rows are removed before the new ones are written, so the import replaces
            // the stored directory instead of adding to it.
            CLS_PDirectorio_BAL ContactosBusiness = new();

            //Truncar tabla de Header y Detail
            _ = ContactosBusiness.TruncateBook();

            //Inicializar Dataset de eBook
            CLS_BookDataset BookDataset = new("PContacto", "num_doc > 0");

            // Each spreadsheet row becomes one header row in the eBook dataset, with source cells
            // looked up by the header names in DocColumnsContactos; nothing reaches the database
            // until Update runs after the loop.
            foreach (DataRow Row in TableContactos.Rows)
            {
                DataRow NewRow = BookDataset.HeaderTable.NewRow();

                NewRow["NivelDeEscalacion"] = Row[DocColumnsContactos[0]];
                NewRow["ProfitCenterMX20"] = Row[DocColumnsContactos[1]];
                NewRow["ProfitCenterMX16"] = Row[DocColumnsContactos[2]];
                NewRow["Planta"] = Row[DocColumnsContactos[3]];
                NewRow["Contacto"] = Row[DocColumnsContactos[4]];
                NewRow["Telefono"] = Row[DocColumnsContactos[5]];
                NewRow["Correo"] = Row[DocColumnsContactos[6]];

                BookDataset.HeaderTable.Rows.Add(NewRow);
            }

            //Actualizar registro(s) de encabezado en la BD
            BookDataset.Update();

            // These reset steps come after Update, so if Update throws they are skipped and the
            // file stays loaded for another attempt.
            ClearPreviewGrid();

            TableContactos = null;

            FileDocType = DocType.VACIO;

            _ = MessageBox.Show("Contactos importados correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
        }

        /// <summary>
        /// Importar Proveedores
        /// </summary>
        /// <exception cref="Exception"></exception>
        private void ImportProveedores()
        {
            // Restarting the counter on each run makes the wait form start again at "1 de N" for a
            // new import.
            ContadorImportacionProveedorres = 0;
            CLS_PProveedores_BAL ProveedoresBusiness = new();

            //Truncar tabla de Header y Detail
            ProveedoresBusiness.TruncateBook();

            //Inicializar Dataset de eBook
            CLS_BookDataset BookDataset = new("PProveedor", "num_doc > 0");

            //Se agrega columna que determina el tipo de proveedor
            //TresCaracteres y CuatroCaracteres
            if (!TableProveedores.Columns.Contains("Tipo"))
                _ = TableProveedores.Columns.Add("Tipo");

            //Se hace la importacion de registros
            foreach (DataRow Row in TableProveedores.Rows)
            {
                ContadorImportacionProveedorres++;
                // For a 120-row table this shows "Importando 3 de 120" on the third row; every row
                // counts, since the loop skips none.
                splashScreenManager1.SetWaitFormDescription(@"Importando " + ContadorImportacionProveedorres.ToString() + @" de " + TableProveedores.Rows.Count.ToString());

                DataRow NewRow = BookDataset.HeaderTable.NewRow();

                // Numeric vendor numbers are left-padded with zeros to ten characters, so 12345
                // becomes 0000012345; non-numeric values pass through unchanged as text.
                NewRow["Vendor"] = IsNum_NumeroProveedor(Row[DocColumnsProveedores[0]].ToString());
                NewRow["Country"] = Row[DocColumnsProveedores[1]];
                NewRow["Name"] = Row[DocColumnsProveedores[2]];
                NewRow["Name2"] = Row[DocColumnsProveedores[3]];
                NewRow["City"] = Row[DocColumnsProveedores[4]];
                NewRow["PostalCode"] = Row[DocColumnsProveedores[5]];
                NewRow["Street"] = Row[DocColumnsProveedores[6]];
                // Converted to text, so the value stored here is the same string that
                // ValidarTipoRFCProveedor classifies below; a DBNull becomes an empty string.
                NewRow["TaxNumber1"] = Row[DocColumnsProveedores[7]].ToString();
                NewRow["TaxNumber2"] = Row[DocColumnsProveedores[8]];
                NewRow["Telephone1"] = Row[DocColumnsProveedores[9]];
                NewRow["VATRegNo"] = Row[DocColumnsProveedores[10]];
                NewRow["Email"] = Row[DocColumnsProveedores[11]];
                // Computed from the same Tax Number 1 text stored above, so the stored type always
                // corresponds to the stored number.
                NewRow["TipoRFC"] = ValidarTipoRFCProveedor(Row[DocColumnsProveedores[7]].ToString());

                BookDataset.HeaderTable.Rows.Add(NewRow);
            }

            //Actualizar registro(s) de encabezado en la BD
            BookDataset.Update();

            ClearPreviewGrid();

            TableProveedores = null;

            FileDocType = DocType.VACIO;

            _ = MessageBox.Show("Proveedores importados correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
        }

        /// <summary>
        /// Verificar las columnas de la tabla que acaba de ser cargada
        /// </summary>
        /// <param name="TableContactos"></param>
        /// <returns></returns>
        private bool VerifyTableContactos(DataTable TableContactos)
        {
            // Returns false at the first missing header; extra columns in the sheet are allowed
            // and are simply not imported.
            foreach (string column in DocColumnsContactos)
            {
                if (!TableContactos.Columns.Contains(column))
                {
                    return false;
                }
            }
            return true;
        }
        /// <summary>
        /// Verificar las columnas de la tabla que acaba de ser cargada
        /// </summary>
        /// <param name="TableProveedores"></param>
        /// <returns></returns>
        private bool VerifyTableProveedores(DataTable TableProveedores)
        {
            foreach (string column in DocColumnsProveedores)
            {
                if (!TableProveedores.Columns.Contains(column))
                {
                    return false;
                }
            }
            return true;
        }
        /// <summary>
        /// Limpiar la vista previa
        /// </summary>
        private void ClearPreviewGrid()
        {
            // Detaching the data source before clearing the columns empties the grid; DoEvents
            // lets the form repaint the empty grid before the long Excel work runs on the UI
            // thread.
            PreviewGridControl.DataSource = null;
            PreviewGridView.ViewCaption = "...";
            PreviewGridView.Columns.Clear();
            Application.DoEvents();
        }
        /// <summary>
        /// Setear las columnas para una tabla cargada de Contactos
        /// </summary>
        private void SetupPreviewGridContactos()
        {
            PreviewGridView.ViewCaption = "Directorio de contactos";
            // These lookups by header name are safe to index only because VerifyTableContactos has
            // already confirmed every name exists in the bound table.
            PreviewGridView.Columns[DocColumnsContactos[0]].Width = 100;
            PreviewGridView.Columns[DocColumnsContactos[1]].Width = 150;
            PreviewGridView.Columns[DocColumnsContactos[2]].Width = 150;
            PreviewGridView.Columns[DocColumnsContactos[3]].Width = 200;
            PreviewGridView.Columns[DocColumnsContactos[4]].Width = 200;
            PreviewGridView.Columns[DocColumnsContactos[5]].Width = 100;
            PreviewGridView.Columns[DocColumnsContactos[6]].Width = 200;

            // Puts a row count in the footer under the first column; the designer's ShowFooter
            // setting makes that footer visible.
            PreviewGridView.Columns[DocColumnsContactos[0]].SummaryItem.SummaryType = SummaryItemType.Count;
            PreviewGridView.Columns[DocColumnsContactos[0]].SummaryItem.FieldName = DocColumnsContactos[0];
        }
        /// <summary>
        /// Setear las columnas para una tabla cargada de Proveedores
        /// </summary>
        private void SetupPreviewGridProveedores()
        {
            PreviewGridView.ViewCaption = "Proveedores activos";
            PreviewGridView.Columns[DocColumnsProveedores[0]].Width = 70;
            PreviewGridView.Columns[DocColumnsProveedores[1]].Width = 50;
            PreviewGridView.Columns[DocColumnsProveedores[2]].Width = 200;
            PreviewGridView.Columns[DocColumnsProveedores[3]].Width = 200;
            PreviewGridView.Columns[DocColumnsProveedores[4]].Width = 150;
            PreviewGridView.Columns[DocColumnsProveedores[5]].Width = 100;
            PreviewGridView.Columns[DocColumnsProveedores[6]].Width = 200;
            PreviewGridView.Columns[DocColumnsProveedores[7]].Width = 100;
            PreviewGridView.Columns[DocColumnsProveedores[8]].Width = 100;
            PreviewGridView.Columns[DocColumnsProveedores[9]].Width = 100;
            PreviewGridView.Columns[DocColumnsProveedores[10]].Width = 100;
            PreviewGridView.Columns[DocColumnsProveedores[11]].Width = 200;

            // Same footer row count, placed under the Vendor column.
            PreviewGridView.Columns[DocColumnsProveedores[0]].SummaryItem.SummaryType = SummaryItemType.Count;
            PreviewGridView.Columns[DocColumnsProveedores[0]].SummaryItem.FieldName = DocColumnsProveedores[0];
        }

        /// <summary>
        /// Carga la informacion de un Excel
        /// </summary>
        /// <param name="FileName">Nombre del Archivo</param>
        /// <param name="Direccion">Dirección donde se encuentra el archivo</param>
        /// <param name="NombreArchivo">Nombe completo del archivo incluyendo la extensión</param>
        /// <returns>Dataset con la información del Excel</returns>
        /// <exception cref="Exception">Error reportado en la funcion</exception>

        public DataSet GetExcel(string FileName, string Direccion, string NombreArchivo)
        {
            // For a chosen file dir\report.xlsx this yields dir\Tempreport.xlsx as the working
            // copy, which BorderTemp writes and ClosedXML then reads.
            string FileCopy = "Temp" + NombreArchivo;
            string OldFile = Path.Combine(Direccion, NombreArchivo);
            string FileTemp = Path.Combine(Direccion, FileCopy);
            try
            {
                // This flag is reset for each worksheet, so the first row of every sheet supplies
                // its column names and every later row is added as data.
                bool IsTableColumns = true;

                //Agregar borde a Templates
                BorderTemp(OldFile, FileTemp);

                using (XLWorkbook workBook = new(FileTemp))
                {
                    // ClosedXML numbers worksheets from 1, which is why the loop runs from 1 to
                    // workSheetCount inclusive.
                    int workSheetCount = workBook.Worksheets.Count();
                    int FilaValida = 1;
                    DataSet DatasetToImport = new();

                    //Recorrer las hojas del excel
                    for (int CurrentSheet = 1; CurrentSheet <= workSheetCount; CurrentSheet++)
                    {
                        IXLWorksheet WSheet = workBook.Worksheet(CurrentSheet);
                        DataTable Tabla = new();
                        IsTableColumns = true;

                        //recorrer las lineas de la hoja
                        foreach (IXLRow Linea in WSheet.Rows())
                        {
                            FilaValida++;
                            if (FilaValida == 20)
                                FilaValida = 12;

                            // Columns.Add with a header name creates a string column. A blank
                            // header gets a default name such as Column1, and a repeated header
                            // throws DuplicateNameException, which the catch below rewraps.
                            if (IsTableColumns == true)
                            {
                                //Extraer columnas del archivo excel
                                foreach (IXLCell Celda in Linea.Cells())
                                    Tabla.Columns.Add(Celda.Value.ToString());
                                IsTableColumns = false;
                            }
                            else
                            {
                                //Extraer las filas del archivo excel
                                Tabla.Rows.Add();
                                // i walks the row's cells in order and serves as the column index,
                                // so each value lands under the header in the same position.
                                int i = 0;
                                foreach (IXLCell Celda in Linea.Cells())
                                {
                                    //Traer el Ultimo resultado de la formula
                                    if (Celda.HasFormula == true)
                                        Tabla.Rows[Tabla.Rows.Count - 1][i] = Celda.CachedValue;
                                    else
                                        Tabla.Rows[Tabla.Rows.Count - 1][i] = Celda.Value.ToString();

                                    i++;
                                }
                            }

                        }

                        //Agregar Fila al data Set
                        DatasetToImport.Tables.Add(Tabla);
                    }

                    // The DataSet is returned from inside the using block, so the workbook is
                    // disposed before the caller gets it, and the finally block then deletes the
                    // temporary file.
                    return DatasetToImport;
                }
            }
            catch (Exception ex)
            {
                // The original message is kept but prefixed, and the exception type becomes a
                // plain Exception; the load handlers catch it and show their own generic message
                // instead.
                string Msx;
                Msx = string.Format("CLS_Excel.GetExcelDataXLSX: {0}", ex.Message);
                Console.WriteLine(Msx);
                throw new Exception(Msx);
            }
            finally
            {
                // This also runs when BorderTemp fails, and it deletes only if SaveAs got far
                // enough to create the copy.
                if (File.Exists(FileTemp))
                    File.Delete(FileTemp);
            }
        }

        /// <summary>
        /// Funcion para crear un borde en un Excel dandole el tamaño correcto a cada una de las columnas
        /// </summary>
        /// <param name="FileName">Archivo a leer</param>
        /// <param name="FileDestino">Archivo donde se guarda el resultado</param>
        public void BorderTemp(string FileName, string FileDestino)
        {
            // Starts an Excel instance through COM; everything opened here is closed and released
            // in the finally block so the Excel process can exit when the work is done.
            ExcelApp ExcelApplication = new ExcelApp();
            Microsoft.Office.Interop.Excel.Workbook WorkBook = null;
            Excel.Worksheet _oSheet = null;
            try
            {
                WorkBook = ExcelApplication.Workbooks.Open(FileName);
                // Only the sheet that is active when the file opens gets borders and formatting,
                // while SaveAs writes every sheet to the copy.
                _oSheet = (Excel.Worksheet)WorkBook.ActiveSheet;
                Excel.Range _oRange, _LastRange;

                //Numero total de filas y columnas
                int TotalRow = _oSheet.UsedRange.Rows.Count;
                // The UsedRange counts give the extent of the data; a sheet with data only in A1
                // yields 1 and 1, so a single cell gets a border.
                int TotalCol = _oSheet.UsedRange.Columns.Count;

                ExcelApplication.Visible = false;

                //Establecer linea a cada celda
                for (int i = 0; i < TotalRow; i++)
                {
                    // Interop cell indexes start at 1, hence i + 1; each pass covers one full row
                    // from column 1 to TotalCol.
                    _oRange = _oSheet.Cells[i + 1, 1];
                    _LastRange = _oSheet.Cells[i + 1, TotalCol];

                    // Applies continuous borders to every cell of the row at once; the wait form
                    // then shows progress such as 3...120.
                    _oSheet.Range[_oRange, _LastRange].Cells.Borders.LineStyle = Excel.XlLineStyle.xlContinuous;

                    // Actualizar mensaje de espera
                    splashScreenManager1.SetWaitFormDescription($@"{i + 1}...{TotalRow}");
                }

                //Letras en negritas en la primera fila
                _oSheet.Rows[1].Font.Bold = 1;
                //Centrar letras
                _oSheet.Rows[1].HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter;
                //Anchura de las columnas
                _oSheet.Columns.AutoFit();

                // SaveAs must succeed before GetExcel opens FileDestino; closing the workbook and
                // quitting Excel below release the Excel process that holds the file.
                WorkBook.SaveAs(FileDestino);
            }
            finally
            {
                // The workbook was already saved as FileDestino, so it closes without saving.
                // Closing, quitting and then releasing the COM references in this order lets Excel
                // exit and frees the temporary file for GetExcel.
                if (WorkBook != null)
                    WorkBook.Close(false);
                ExcelApplication.Workbooks.Close();
                ExcelApplication.Quit();
                if (_oSheet != null && Marshal.IsComObject(_oSheet))
                    _ = Marshal.ReleaseComObject(_oSheet);
                if (WorkBook != null && Marshal.IsComObject(WorkBook))
                    _ = Marshal.ReleaseComObject(WorkBook);
                if (Marshal.IsComObject(ExcelApplication))
                    _ = Marshal.ReleaseComObject(ExcelApplication);
            }
        }

        /// <summary>
        /// Anything double.TryParse reads with NumberStyles.Any and the invariant culture counts as
        /// a number and is padded as text: "12.5" becomes "00000012.5" and "1,234" becomes
        /// "000001,234". A null Expression reaches ToString in the else branch.
        /// </summary>
        private string IsNum_NumeroProveedor(object Expression)
        {

            string functionReturnValue = string.Empty;

            if (double.TryParse(Convert.ToString(Expression), System.Globalization.NumberStyles.Any, System.Globalization.NumberFormatInfo.InvariantInfo, out _))
                functionReturnValue = EstandarizarNumeroProveedor(Expression.ToString());
            else
                functionReturnValue = Expression.ToString();
            return functionReturnValue;
        }

        private string EstandarizarNumeroProveedor(string NumProv)
        {

            string strCeros = string.Empty;

            // Adds 10 - length zeros: "12345" gives loopTo 4, so five zeros and "0000012345". A
            // value of ten or more characters makes loopTo negative, so it comes back unchanged.
            for (int i = 0, loopTo = 10 - NumProv.Length - 1; i <= loopTo; i++)
                strCeros = strCeros + "0";

            return strCeros + NumProv;
        }

        /// <summary>
        /// Classifies a tax ID by pattern: four letters (A-Z, Ñ, &amp;), a six-digit YYMMDD date
        /// with month 01-12 and day 01-31, then three more characters. A match returns
        /// CuatroCaracteres; every other value, including a three-letter ID, an empty string or
        /// lowercase letters, returns TresCaracteres. An empty string is returned only if
        /// the regex throws.
        /// </summary>
        private string ValidarTipoRFCProveedor(string RFC)
        {
            try
            {
                // ABCD850131XY1 matches: four letters, then 85, 01 and 31 as year, month and day,
                // then XY1. ABCD851331XY1 fails on month 13 and so returns TresCaracteres.
                Regex Expresion = new("^([A-ZÑ&]{4}([0-9]{2})(0[1-9]|1[0-2])(0[1-9]|1[0-9]|2[0-9]|3[0-1])[A-Z|\\d]{3})$");
                if (Expresion.IsMatch(RFC))
                {
                    return CLS_PProveedores_Info.TiposRFCP.CuatroCaracteres.ToString();
                }
                else
                {
                    return CLS_PProveedores_Info.TiposRFCP.TresCaracteres.ToString();
                }
            }
            catch (Exception ex)
            {
                // The full exception text is shown and the method returns instead of rethrowing,
                // so the import or verify loop that called it carries on with the next row.
                _ = MessageBox.Show(ex.ToString(), "", MessageBoxButtons.OK);
                return "";
            }
        }

        private void barButtonItemVer_Prov_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Replaces TableProveedores with the database rows, so a supplier file loaded earlier
            // is no longer held after this click.
            CLS_PProveedores_BAL ProveedoresBAL = new CLS_PProveedores_BAL();
            TableProveedores = ProveedoresBAL.GetProveedores();
            PreviewGridControl.DataSource = TableProveedores;
            // SetupPreviewGridProveedores looks columns up by the spreadsheet header names, so the
            // table returned by GetProveedores must use those same column names.
            SetupPreviewGridProveedores();
            // Classification runs after the grid is bound; it writes the Tipo cells of the bound
            // table, and RefreshDataSource then makes the grid show the new values.
            UpdateTipoProveedor();
            PreviewGridControl.RefreshDataSource();
        }

        private void UpdateTipoProveedor()
        {
            try
            {
                CLS_PProveedores_BAL ProveedoresBAL = new CLS_PProveedores_BAL();
                CLS_PProveedores_Info info = new CLS_PProveedores_Info();
                // Each row is copied into a new info object by column name and saved one at a
                // time. If a column is missing or ID is not an integer, the loop stops at that row
                // and shows the error, and rows saved before it keep their update.
                foreach (DataRow Row in TableProveedores.Rows)
                {
                    info = new CLS_PProveedores_Info();
                    info.Id = Convert.ToInt32(Row["ID"].ToString());
                    info.Vendor = Row["Vendor"].ToString();
                    info.Country = Row["Country"].ToString();
                    info.Name = Row["Name"].ToString();
                    info.Name2 = Row["Name 2"].ToString();
                    info.City = Row["City"].ToString();
                    info.PostalCode = Row["Postal Code"].ToString();
                    info.Street = Row["Street"].ToString();
                    info.TaxNumber1 = Row["Tax Number 1"].ToString();
                    info.TaxNumber2 = Row["Tax Number 2"].ToString();
                    info.Telephone1 = Row["Telephone 1"].ToString();
                    info.VATRegNo = Row["VAT Reg. No."].ToString();
                    info.Email = Row["Email"].ToString();
                    info.TipoRFC = ValidarTipoRFCProveedor(Row["Tax Number 1"].ToString());
                    Row["Tipo"] = ValidarTipoRFCProveedor(Row["Tax Number 1"].ToString());
                    ProveedoresBAL.Save(info);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString(), "Error de verificacion");
            }

        }

        #endregion

    }
}
