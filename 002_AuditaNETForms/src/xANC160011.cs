/*
 * Imports electronic invoice XML files, from a single chosen file or from a whole folder tree, and
 * lists each file's outcome in a read-only grid. On load it reads the saved configuration, fills
 * the import, processed and error folder editors with saved folders that still exist, binds a
 * fresh table to the grid and scans the import folder at once. Each file goes through
 * ImportDocument, which validates it and appends one row, and then ImportComprobante, which skips
 * known UUIDs, saves master and detail records, moves the file and saves a log entry. Six book
 * datasets shared across those calls collect client, supplier, worker and product entries found in
 * the files, and after a folder scan the user is asked whether to review each non-empty one. The
 * inherited bEnableEvents flag keeps handlers from running while another import is under way.
 */
using System;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using static LORVAVEX.EVRERA.GLOBAL;

namespace AuditaNET.Forms
{
    public partial class xANC160011 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region Variables
        /// <summary>
        /// Table bound to the grid for the current run. Every import entry point replaces it with a
        /// fresh table from CreateSourceTable, so the results of an earlier run disappear from the
        /// grid when a new one starts.
        /// </summary>
        private DataTable m_dataSource;
        /// <summary>
        /// Loaded in loadImportOptions. Its TipoFecha value is passed to every validation call in
        /// ImportDocument, and its three folder paths seed the folder editors when the form opens.
        /// </summary>
        CLS_GeneralConfig_BAL generalConfigBAL;
        CLS_GeneralConfig_Info generalConfigInfo;
        /// <summary>
        /// The six book datasets are recreated at the start of each folder scan.
        /// FillAdditionalBooks fills them through ref parameters as files are saved, and
        /// getDirectoryFiles offers each non-empty one for saving once the scan ends.
        /// </summary>
        CLS_BookDataset ClientsDataset;
        CLS_BookDataset SuppliersDataset;
        CLS_BookDataset TrabajadorDataset;
        CLS_BookDataset ProductDataset;
        CLS_BookDataset SupplierProductDataset;
        CLS_BookDataset TrabajadorProductDataset;

        #endregion


        public xANC160011()
        {
            InitializeComponent();
        }

        #region Methods
        /// <summary>
        /// Every column is built with DataColumn(name), which gives it the string type. IsValid
        /// therefore holds text such as "1" or "2", and the numeric 2 assigned in ImportComprobante
        /// is stored as "2", which is the value RowStyle compares against. Columns are added in the
        /// order of the array below.
        /// </summary>
        private DataTable CreateSourceTable()
        {
            DataTable dt = new DataTable();
            var lstColumnsString = new string[]
            {
                "FechaFacturacion", "FechaTimbrado", "IsValid", "Origen", "uuid", "Serie", "RFCEmisor",
                "RFCReceptor", "RazonSocialEmisor", "RazonSocialReceptor",
                "Subtotal", "FullFileName", "Iva", "Total", "XML", "Folio", "TipoComprobante", "ResultMessage", "FileName", "IdBitacora", 
                "Anio", "Mes", "Moneda","TipoCambio" //Los nuevos campos Anio y Mes siempre deben de ir juntos antes de "Moneda"
            };

            foreach (var item in lstColumnsString)
            {
                DataColumn dc = new DataColumn(item);
                dt.Columns.Add(dc);
            }

            return dt;
        }

        /// <summary>
        /// Obtiene la informacion del archivo xml y la agrega a la tabla de la rejilla
        /// </summary>
        /// <param name="Filepath">Path del archivo xml</param>
        /// <param name="ProcessedPath">Carpeta que guarda los archivos ya importados</param>
        /// <param name="ErrorPath">Carpeta destinada a los erroroes de importacion</param>
        /// <param name="BitacoraInfo">Registro de bitacora del archivo</param>
        /// <returns></returns>
        private DataRow ImportDocument(string Filepath,string ProcessedPath,string ErrorPath, ref CLS_BitacoraInfo BitacoraInfo)
        {
            // Hacemos la validacion del xml
            var row = new CLS_IoXMLBAL().GetXmlFileInfo(generalConfigInfo.TipoFecha, Filepath, ErrorPath, ValidatedFilesGridControl.DataSource as DataTable, ref BitacoraInfo, false);
            (ValidatedFilesGridControl.DataSource as DataTable).Rows.Add(row);
            Application.DoEvents();
            // The returned row is the same object that was just added to the grid's table, so
            // later changes to ResultMessage and IsValid in ImportComprobante appear in the grid
            // without rebinding.
            return row;
        }

        /// <summary>
        /// Runs from the Load handler. It reads the configuration, binds an empty table to the
        /// grid, copies each saved folder into its editor only when that folder exists, and then
        /// scans the import folder.
        /// </summary>
        private void loadImportOptions()
        {
            generalConfigBAL = new CLS_GeneralConfig_BAL();
            generalConfigInfo = generalConfigBAL.GetGeneralConfigInfo();
            m_dataSource = CreateSourceTable();
            ValidatedFilesGridControl.DataSource = m_dataSource;
            // When no configuration record comes back, the editors keep their designed values and
            // no scan takes place.
            if (generalConfigInfo != null)
            {
                if (Directory.Exists(generalConfigInfo.ImportErrorPath))
                {
                    ErrorFolderbuttonEdit.Text = generalConfigInfo.ImportErrorPath;
                }
                if (Directory.Exists(generalConfigInfo.ImportProcessedPath))
                {
                    ProcessedFolderbuttonEdit.Text = generalConfigInfo.ImportProcessedPath;
                }
                if (Directory.Exists(generalConfigInfo.ImportXMLPath))
                {
                    ImportFolderbuttonEdit.Text = generalConfigInfo.ImportXMLPath;
                }
                // The scan runs whether or not the saved import folder exists. If it does not
                // exist, the editor keeps its earlier text, and an empty or missing path makes
                // Directory.GetFiles throw; that exception reaches the message box in the Load
                // handler.
                getDirectoryFiles(ImportFolderbuttonEdit.Text);
            }
        }

        /// <summary>
        /// Imports every .xml file found under the given folder one at a time, then asks the user
        /// about each book dataset that collected entries during the run.
        /// </summary>
        private void getDirectoryFiles(String directory)
        {

            try
            {
                // AllDirectories makes the search recursive, so XML files in subfolders are
                // imported as well. The file list is fixed before the loop starts, so moving files
                // during the loop does not change what gets processed.
                string[] filenames = Directory.GetFiles(directory, "*.xml", SearchOption.AllDirectories);
                // Both paths are read once from the editors, so every file in this run uses the
                // same processed and error folders.
                string ErrorPath = ErrorFolderbuttonEdit.Text;
                string ProcessedPath = ProcessedFolderbuttonEdit.Text;
                // Recreating the datasets here means entries from an earlier scan are not offered
                // again. The condition 1 > 2 can never be true.
                ClientsDataset = new CLS_BookDataset("eClient", "1 > 2", null, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);
                SuppliersDataset = new CLS_BookDataset("eSupplier", "1 > 2", null, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);
                TrabajadorDataset = new CLS_BookDataset("eTrabajador", "1 > 2", null, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);
                ProductDataset = new CLS_BookDataset("eProduct", "1 > 2", null, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);
                SupplierProductDataset = new CLS_BookDataset("eProductSupplier", "1 > 2", null, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);
                TrabajadorProductDataset = new CLS_BookDataset("eProductTrabajador", "1 > 2", null, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);

                // The wait form is opened before the loop and stays open until the first prompt or
                // the finally block closes it.
                splashScreenManager1.ShowWaitForm();
                splashScreenManager1.SetWaitFormCaption("Obteniendo informacion del  comprobante");
                Application.DoEvents();
                int i = 1;
                foreach (String filename in filenames)
                {
                    // For the third of ten files the description reads "3 de 10...".
                    splashScreenManager1.SetWaitFormDescription(string.Format("{0} de {1}...",i,filenames.Count()));
                    // Starts as null and is filled through ref by the validation call in
                    // ImportDocument. ImportComprobante then writes its message and master id into
                    // it and saves it.
                    CLS_BitacoraInfo BitacoraInfo = null;
                    var returnedRow = ImportDocument(filename, ProcessedPath, ErrorPath,ref BitacoraInfo);
                    ImportComprobante(returnedRow, i, BitacoraInfo, ProcessedPath, ErrorPath);
                    // Row handles start at 0 while i starts at 1. For the third file, handle 2 is
                    // focused, which is that file's row because each ImportDocument call appends
                    // exactly one row.
                    ValidateFiles1GridView.FocusedRowHandle = i - 1;
                    i++;
                }
                // Each block closes the wait form before showing its modal question, because any
                // of the six may be the first prompt of the run. Order: clients, suppliers,
                // workers, products, supplier products, worker products.
                if(ClientsDataset != null && ClientsDataset.HeaderTable != null && ClientsDataset.HeaderTable.Rows.Count > 0)
                {
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }

                    if (MessageBox.Show(string.Format("Se han encontrado {0} Clientes. Desea guardarlos?", ClientsDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.Yes)
                    {
                        // The dialog receives the collected header table and is disposed by the
                        // using block after it closes. Supplier and worker tables use this same
                        // dialog type, and the three product tables use xANC190010.
                        using (var form = new xANC180010())
                        {
                            form.setDataSource(ClientsDataset.HeaderTable);
                            form.Text = "Clientes";
                            form.ShowDialog();
                        }
                    }
                }
                if (SuppliersDataset != null && SuppliersDataset.HeaderTable != null && SuppliersDataset.HeaderTable.Rows.Count > 0)
                {
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                    if (MessageBox.Show(string.Format("Se han encontrado {0} Proveedores. Desea guardarlos?", SuppliersDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.Yes)
                    {
                        using (var form = new xANC180010())
                        {
                            form.setDataSource(SuppliersDataset.HeaderTable);
                            form.Text = "Proveedores";
                            form.ShowDialog();
                        }
                    }
                }
                if (TrabajadorDataset != null && TrabajadorDataset.HeaderTable != null && TrabajadorDataset.HeaderTable.Rows.Count > 0)
                {
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                    if (MessageBox.Show(string.Format("Se han encontrado {0} Trabajadores. Desea guardarlos?", TrabajadorDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.Yes)
                    {
                        using (var form = new xANC180010())
                        {
                            form.setDataSource(TrabajadorDataset.HeaderTable);
                            form.Text = "Trabajadores";
                            form.ShowDialog();
                        }
                    }
                }
                if (ProductDataset != null && ProductDataset.HeaderTable != null && ProductDataset.HeaderTable.Rows.Count > 0)
                {
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                    if (MessageBox.Show(string.Format("Se han encontrado {0} Productos. Desea guardarlos?", ProductDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.Yes)
                    {
                        using (var form = new xANC190010())
                        {
                            form.setDataSource(ProductDataset.HeaderTable);
                            form.Text = "Productos";
                            form.ShowDialog();
                        }
                    }
                }
                if (SupplierProductDataset != null && SupplierProductDataset.HeaderTable != null && SupplierProductDataset.HeaderTable.Rows.Count > 0)
                {
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                    if (MessageBox.Show(string.Format("Se han encontrado {0} Productos de proveedor. Desea guardarlos?", SupplierProductDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.Yes)
                    {
                        using (var form = new xANC190010())
                        {
                            form.setDataSource(SupplierProductDataset.HeaderTable);
                            form.Text = "Productos Proveedores";
                            form.ShowDialog();
                        }
                    }
                }
                if (TrabajadorProductDataset != null && TrabajadorProductDataset.HeaderTable != null && TrabajadorProductDataset.HeaderTable.Rows.Count > 0)
                {
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                    if (MessageBox.Show(string.Format("Se han encontrado {0} Productos de trabajadores. Desea guardarlos?", TrabajadorProductDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.Yes)
                    {
                        using (var form = new xANC190010())
                        {
                            form.setDataSource(TrabajadorProductDataset.HeaderTable);
                            form.Text = "Productos Trabajador";
                            form.ShowDialog();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Callers receive a new exception that carries only the original message. The
                // folder button handler and the Load handler show it in a message box.
                throw new Exception(ex.Message);
            }
            finally
            {
                // This runs after both success and failure, so the wait form is always closed when
                // the scan ends.
                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                }
            }
        }

        /// <summary>
        /// Persists one row produced by ImportDocument. A row already known by UUID gets status "2"
        /// and its file goes to the error folder. A valid row ("1") is saved as a master record,
        /// plus payroll receipt data when needed, and then a detail record, after which its file
        /// goes to the processed folder. Any exception gives the row status "2" and sends its file
        /// to the error folder.
        /// </summary>
        private void ImportComprobante(DataRow row, int counter, CLS_BitacoraInfo bitacoraInfo, string processedPath, string errorPath)
        {
            var maestraBAL = new CLS_gMaestraBAL();
            var comprobanteBAL = new CLS_gComprobanteBAL();
            var bitacoralBAL = new CLS_BitacoraBAL();
            try
            {
                
                Application.DoEvents();
                // The column is created as "uuid". DataColumnCollection lookup falls back to a
                // case-insensitive match, so "UUID" finds it; the same applies to "isValid" in the
                // catch block.
                var exists = maestraBAL.ExistComprobante(row["UUID"].ToString().Trim());
                if (!exists)
                {
                    // A row that did not pass validation falls through without being saved or
                    // moved here. Only the log entry in the finally block is written, and the row
                    // keeps the message set during validation.
                    if (row["IsValid"].ToString() == "1")
                    {
                        row["ResultMessage"] = "Procesando...";
                        // Procedemos a guardar el Comprobante Fiscal.
                        CLS_gMaestraInfo gMaestraObject = CLS_IoXMLBAL.CreategMaestraObject(row);
                        // The file is parsed again as a CFDI 3.2 comprobante. A parse failure
                        // lands in the catch block, so the row is marked "2" and the file is moved
                        // to the error folder.
                        var comprobanteCfdv32 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(row["FullFileName"].ToString());
                        if (gMaestraObject == null)
                        {
                            throw new Exception("No he podido crear el objeto gMaestraInfo");
                        }
                        var reciboBal = new CLS_ReciboBAL();
                        // Payroll receipts only. The receipt is saved first, and its key and the
                        // first concept's description are copied onto the master object before the
                        // master is saved. The version returned through ref selects the filler
                        // used for version 1.2 or the other filler.
                        if (gMaestraObject.Origen == "Recibos de Nómina")
                        {
                            var version = "";
                            gMaestraObject.ClaveNomina = reciboBal.Save(row["FullFileName"].ToString(), comprobanteCfdv32, ref version, gMaestraObject.uuid);
                            // If the comprobante has no concepts, this index throws, and the catch
                            // block sends the file to the error folder.
                            gMaestraObject.TipoNomina = comprobanteCfdv32.Conceptos[0].descripcion;
                            
                            if (version == "1.2")
                                reciboBal.FillgMaestraObjectWithRecibo12(ref gMaestraObject, row["FullFileName"].ToString());
                            else
                               reciboBal.FillgMaestraObjectWithRecibo(ref gMaestraObject, row["FullFileName"].ToString());
                        }
                        var additionalComponentsBal = new CLS_AdditionalComponentsBAL();
                        // Adds the entries found in this file to the six shared datasets through
                        // ref. This happens before the master save, so entries are collected even
                        // when a later step fails.
                        additionalComponentsBal.FillAdditionalBooks(row["Origen"].ToString(), row["FullFileName"].ToString(), ref ClientsDataset, ref SuppliersDataset, ref TrabajadorDataset, ref ProductDataset, ref SupplierProductDataset,ref TrabajadorProductDataset);
                        // Returns the new master id. When the id is 0 or less, no detail is saved,
                        // the message stays "Procesando..." and the file stays where it is.
                        int maestraId = maestraBAL.Save(gMaestraObject, row["FullFileName"].ToString(), null);
                        if (maestraId > 0)
                        {
                            
                            row["ResultMessage"] = "Creando detalle...";
                            // The detail is linked to the master through maestraId and uses the
                            // CFDI version stored on the master object.
                            var gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(row, maestraId, gMaestraObject.VersionCFDI, "");
                            if (gComprobanteInfo == null)
                            {
                                throw new Exception("Se ha producido un error por lo que no he podido guardar la informacion del comprobante.");
                            }
                            comprobanteBAL.Save(gComprobanteInfo);
                            row["ResultMessage"] = "Importado ok...";
                            // The log entry is linked to the new master record. The file moves to
                            // the processed folder only after both the master and the detail have
                            // been saved.
                            bitacoraInfo.IdgMaestra = maestraId;
                            bitacoraInfo.Message = row["ResultMessage"].ToString();
                            CLS_IoXMLBAL.Movexml(row["FullFileName"].ToString(), processedPath, "");
                        }
                    }
                }
                else
                {
                    // For serie A and folio 15 the message reads "Ya existe el comprobante A-15".
                    // Status 2 makes RowStyle color the row, and the file is moved to the error
                    // folder.
                    row["ResultMessage"] = $"Ya existe el comprobante {row["Serie"]}-{row["Folio"]}";
                    row["IsValid"] = 2;
                    bitacoraInfo.Message = row["ResultMessage"].ToString();
                    CLS_IoXMLBAL.Movexml(row["FullFileName"].ToString(), errorPath, "");
                }

            }
            catch (Exception ex)
            {
                // Failures from any step above end here, including the exceptions thrown for null
                // master or detail objects. The exception message replaces the row's message.
                row["ResultMessage"] = ex.Message;
                row["isValid"] = 2;
                bitacoraInfo.Message = row["ResultMessage"].ToString();
                CLS_IoXMLBAL.Movexml(row["FullFileName"].ToString(), errorPath, "");
            }
            finally
            {
                Application.DoEvents();
                // Runs on every path, so exactly one log entry is saved for each file passed in.
                bitacoralBAL.Save(bitacoraInfo);
            }
        }

        #endregion

        #region Events
        private void RibbonControl_Click(object sender, EventArgs e)
        {
            if (folderBrowserDialog1.ShowDialog() == DialogResult.OK)
            {
                if (!string.IsNullOrEmpty(folderBrowserDialog1.SelectedPath))
                {
                    ImportFolderbuttonEdit.Text = folderBrowserDialog1.SelectedPath;
                }
            }
        }

        private void xANC160010_Load(object sender, EventArgs e)
        {
            // bStart makes only one Load pass run at a time. Clearing bEnableEvents makes the
            // handlers that check it return without work while the configuration loads and the
            // first scan runs.
            if (bStart)
            {
                bStart = false;
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    SetProgramMessage("Cargando módulo.");
                    FormNameBarStaticItem.Caption = this.Name;
                 
                    try
                    {
                        // A failure is shown together with its stack trace. The finally block
                        // restores both flags, the status text and the cursor whether or not
                        // loading succeeded.
                        loadImportOptions();
                    }
                    catch (Exception exception)
                    {
                        MessageBox.Show(exception.Message + Environment.NewLine + exception.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    finally
                    {
                        bStart = true;
                        bEnableEvents = true;
                        SetProgramMessage("");
                        Cursor = Cursors.Default;
                    }
                }
            }
        }

        /// <summary>
        /// Imports a single chosen XML file into a fresh grid table. Unlike the folder scan, the
        /// book datasets are not recreated here and no save prompts follow.
        /// </summary>
        private void importXMLbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                SetProgramMessage("Iniciando proceso de importacion.");

                try
                {
                    string openPath = CLS_FileAccess.PerformOpenFileDialog("Importacion de xml", "xml files (*.xml)|*.xml", ".xml");
                    // If the user cancels, the path is empty, so nothing runs and the grid keeps
                    // its previous rows.
                    if (!string.IsNullOrWhiteSpace(openPath))
                    {
                        splashScreenManager1.ShowWaitForm();
                        splashScreenManager1.SetWaitFormCaption("Obteniendo información");
                        splashScreenManager1.SetWaitFormDescription("Validando xml...");
                        // The table is replaced only after a file has been chosen, so the grid is
                        // cleared only when an import actually starts.
                        m_dataSource = CreateSourceTable();

                        ValidatedFilesGridControl.DataSource = m_dataSource;

                        string ErrorPath = ErrorFolderbuttonEdit.Text;
                        string ProcessedPath = ProcessedFolderbuttonEdit.Text;

                        CLS_BitacoraInfo BitacoraInfo = null;

                        // The single file always counts as number 1.
                        int counter = 1;
                        var resultedRowForImport = ImportDocument(openPath, ProcessedPath, ErrorPath,ref BitacoraInfo);
                        ImportComprobante(resultedRowForImport, counter, BitacoraInfo, ProcessedPath, ErrorPath);
                    }
                }
                catch (Exception exception)
                {
                    MessageBox.Show(exception.Message + Environment.NewLine + exception.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                    SetProgramMessage("");
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                }
            }
        }

        /// <summary>
        /// Clears the grid before asking for a folder, so cancelling the folder choice leaves the
        /// grid empty.
        /// </summary>
        private void DirectorybarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    m_dataSource = CreateSourceTable();
                    ValidatedFilesGridControl.DataSource = m_dataSource;
                    string path = CLS_Directory.SelectPath();
                    if (!string.IsNullOrEmpty(path))
                    {
                        // Errors from the scan arrive as the rethrown message and are shown by the
                        // catch block below.
                        getDirectoryFiles(path);
                    }
                }
                catch (Exception exception)
                {
                    MessageBox.Show(exception.Message + Environment.NewLine + exception.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                }
            }

        }

        private void ImportbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                SetProgramMessage("Iniciando importación al sistema");
                try
                {
                    if (((DataTable)ValidatedFilesGridControl.DataSource).Rows.Count > 0)
                    {
                        string ErrorPath = ErrorFolderbuttonEdit.Text;
                        string ProcessedPath = ProcessedFolderbuttonEdit.Text;
                        CLS_BitacoraInfo BitacoraInfo = new CLS_BitacoraInfo();
                        CLS_gMaestraSAT_BAL gmaestrasat_bll = new CLS_gMaestraSAT_BAL();
                        splashScreenManager1.ShowWaitForm();
                        splashScreenManager1.SetWaitFormCaption("Importando al sistema.");
                        foreach (DataRow row in ((DataTable)ValidatedFilesGridControl.DataSource).Rows)
                        {
                        }
                    }
                }
                catch (Exception exception)
                {
                    MessageBox.Show(exception.Message + Environment.NewLine + exception.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    SetProgramMessage("");
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                }
            }

        }

        private void SearchbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Toggles the grid's find panel on each click.
            if (ValidateFiles1GridView.IsFindPanelVisible)
            {
                ValidateFiles1GridView.HideFindPanel();
            }
            else
            {
                ValidateFiles1GridView.ShowFindPanel();
            }
        }

        private void PrintPreviewbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Previews the grid as currently displayed, including the footer summaries.
            ValidatedFilesGridControl.ShowPrintPreview();
        }

        private void ExcelbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Exports the grid's current contents through the shared Excel helper.
            CLS_Excel.ExportAndOpenExcelFile(ValidatedFilesGridControl);
        }

        /// <summary>
        /// Colors rows whose status is "2" (duplicates and failed imports) with a
        /// salmon-to-seashell background. All other rows keep the default look.
        /// </summary>
        private void ValidateFiles1GridView_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {
            try
            {
                // Negative handles belong to special grid rows rather than data rows. Cells that
                // are still DBNull are skipped as well.
                if (e.RowHandle >= 0 && ValidateFiles1GridView.GetRowCellValue(e.RowHandle, ValidateFiles1GridView.Columns["IsValid"]) != DBNull.Value)
                {
                    string status = (ValidateFiles1GridView.GetRowCellValue(e.RowHandle, ValidateFiles1GridView.Columns["IsValid"])).ToString();
                    if (!string.IsNullOrEmpty(status) && "2".Equals(status.Trim()))
                    {
                        e.Appearance.BackColor = Color.Salmon;
                        e.Appearance.BackColor2 = Color.SeaShell;
                    }
                }
            }
            catch (Exception exception)
            {
                MessageBox.Show(exception.Message + Environment.NewLine + exception.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }


        /// <summary>
        /// Shared by all three folder editors, so sender is whichever editor was clicked. After a
        /// folder is picked, all three editors' paths are written to the configuration together.
        /// </summary>
        private void ImportFolderbuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            try
            {
                if (folderBrowserDialog1.ShowDialog() == DialogResult.OK)
                {
                    if (!string.IsNullOrEmpty(folderBrowserDialog1.SelectedPath))
                    {
                        (sender as ButtonEdit).Text = folderBrowserDialog1.SelectedPath;
                        // These locals shadow the form's fields of the same names, so the
                        // configuration loaded at startup, including TipoFecha, is not refreshed
                        // by this handler.
                        CLS_GeneralConfig_BAL generalConfigBAL= new CLS_GeneralConfig_BAL();
                        CLS_GeneralConfig_Info generalConfigInfo = generalConfigBAL.GetGeneralConfigInfo();
                        // Guadamos los valores Path del Paso 1 para que se mantengan durante todo el proceso
                        if (generalConfigInfo != null)
                        {
                            generalConfigInfo.ImportXMLPath = ImportFolderbuttonEdit.Text;
                            generalConfigInfo.ImportProcessedPath = ProcessedFolderbuttonEdit.Text;
                            generalConfigInfo.ImportErrorPath = ErrorFolderbuttonEdit.Text;

                        }
                        generalConfigBAL.Save(generalConfigInfo);
                    }
                }
            }
            catch (Exception exception)
            {
                MessageBox.Show(exception.Message + Environment.NewLine + exception.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        #endregion
    }
}
