/*
 * Reads fixed-width .txt exports into one in-memory table, shows them in the grid with problem
 * rows highlighted, then saves the usable rows through the paper business layer and writes an
 * import log per file. Files come either from the configured directory when the form loads or from
 * a folder the user picks; a file name the log reports as known is not parsed but listed and
 * logged as already imported. GetTXT parses each line by fixed character positions into
 * TablaTemporal, writes missing-field messages into an Errores column and passes the file to
 * PaperBAL.MoverArchivos with a target directory. GuardarImportacion, run from the Importar
 * button, skips rows lacking required fields, inserts or updates the rest, then calls
 * GuardarBitacora. The bEnableEvents flag, the cursor and the wait form are set before and
 * restored after each long step, and with InicioAutomatico set the form stays hidden, imports
 * without prompts and closes.
 */
using DevExpress.Data;
using DevExpress.XtraGrid.Columns;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper.Catalogos;
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper;
using static LORVAVEX.EVRERA.GLOBAL;
using DevExpress.XtraExport;
using DevExpress.XtraPrinting;
using System.Diagnostics;

namespace AuditaNET.Forms.Paper
{
    public partial class xANP100010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region Variables privadas
        /// <summary>
        /// Parsed rows from every file read in one scan; GetTXT appends to it and returns it, so
        /// the grid, GuardarImportacion and GuardarBitacora all work on this one table. CargarTabla
        /// must add its columns before the first parse.
        /// </summary>
        private DataTable TablaTemporal = new DataTable();
        /// <summary>
        /// One-column table (Archivo, added by CargarTableTXT) listing file names skipped as
        /// already imported; it becomes the data source of the dialog that reports them.
        /// </summary>
        private DataTable TablaTXTRegistrados = new DataTable();
        private CLS_Paper_BAL PaperBAL = new CLS_Paper_BAL();
        private CLS_ConfPaper_BAL ConfPaper = new CLS_ConfPaper_BAL();
        private CLS_ConfPaper_Info ConfInfo = new CLS_ConfPaper_Info();
        private CLS_PProveedores_BAL ProveedoresP = new CLS_PProveedores_BAL();
        private CLS_PProveedores_Info ProveedorInfo = new CLS_PProveedores_Info();

        /// <summary>
        /// Path of the last file handed to GetTXT; CargarArchivos first sets it to the chosen
        /// folder and then overwrites it for each parsed file.
        /// </summary>
        private string DireccionArchivo = string.Empty;
        /// <summary>
        /// Processed directory taken from the general configuration in the Load handler.
        /// </summary>
        private string DirectorioProcesados = string.Empty;
        /// <summary>
        /// Progress counter for GuardarImportacion. It is reset to 1 at the start of each import.
        /// </summary>
        int contador = 1;


        /// <summary>
        /// Name of the last file parsed.
        /// </summary>
        string FileNameTXT = string.Empty;
        /// <summary>
        /// Set when any scanned file was already in the log; it decides whether the summary box or
        /// the already-imported dialog is shown.
        /// </summary>
        bool ArchivosImportados;
        #endregion

        #region Variables Publicas
        /// <summary>
        /// Read by the Load handler, so a caller must set it before the form loads; when true the
        /// form stays hidden, imports without asking and closes itself.
        /// </summary>
        public bool InicioAutomatico;
        /// <summary>
        /// Set by GetTXT when any line has a flagged field; a manual import then asks for
        /// confirmation first.
        /// </summary>
        public bool ErroresLectura;
        /// <summary>
        /// Set by GetTXT when a parse failure happened on an empty line; CargarArchivos then shows
        /// the already-imported dialog instead of the summary.
        /// </summary>
        public bool Excepcionvacios;
        /// <summary>
        /// ContLinea counts lines of the file being parsed, ContadorErroresSap counts flags across
        /// the scan (see GetTXT for how one line adds to it), and TotalRegistros is the line count
        /// of the latest non-empty file, used only in progress text.
        /// </summary>
        int ContLinea, ContadorErroresSap, TotalRegistros;
        #endregion

        #region FormLoad
        public xANP100010()
        {
            InitializeComponent();
        }
        private void xANP100010_Load(object sender, EventArgs e)
        {
            // Hiding keeps an automatic run off screen; the rest of the handler still runs in
            // full.
            if (InicioAutomatico)
            {
                this.Visible = false;
            }



            // The log business object answers whether a file name was imported before and saves
            // the already-imported entries.
            CLS_BitacoraPaper_BAL importado = new CLS_BitacoraPaper_BAL();

            // Both tables get their columns here, once; adding them again would throw on duplicate
            // column names.
            CargarTabla();
            CargarTableTXT();

            // The directory to scan comes from the configuration, not from a picker; the processed
            // and errors directories shown below are later passed to GetTXT as move targets.
            ConfInfo = ConfPaper.GetGeneralConfigInfo();
            DirectorioProcesados = ConfInfo.DirectorioProcesados;
            TXTButtonEdit.Text = ConfInfo.DirectorioSAP;
            ProcesadosTextEdit.Text = ConfInfo.DirectorioProcesados;
            ErroresTextEdit.Text = ConfInfo.DirectorioErrores;
            FormNameBarStaticItem.Caption = this.Name;

            // Built before the guard; if the directory does not exist, GetFiles throws inside the
            // try and the empty catch swallows it, leaving the grid empty and no message shown.
            DirectoryInfo dir = new DirectoryInfo(ConfInfo.DirectorioSAP);
            // bEnableEvents blocks re-entry while the scan runs; the finally block always sets it
            // back to true and restores the cursor.
            if ((TXTButtonEdit.Text != null) && (bEnableEvents))
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {

                    if (!splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.ShowWaitForm();
                    }

                    splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                    // Lets the wait form paint before the blocking file loop starts.
                    Application.DoEvents();

                    foreach (var FileName in dir.GetFiles("*.txt"))
                    {
                        // A positive result is treated as an already-imported file name: the file
                        // is not parsed, its name is listed for the dialog and a log entry marked
                        // as not processed is saved.
                        int i = importado.ValidarArchivo(FileName.Name.ToString());
                        if (i > 0)
                        {
                            DataRow TablaRegistros = TablaTXTRegistrados.NewRow();
                            TablaRegistros[0] = FileName.Name;
                            TablaTXTRegistrados.Rows.Add(TablaRegistros);

                            CLS_BitacoraPaper_Info bitacoraPaper = new CLS_BitacoraPaper_Info();
                            bitacoraPaper.FileName = FileName.Name;
                            bitacoraPaper.FechaImportacion = DateTime.Now;
                            bitacoraPaper.UsuarioPaper = gUsuario.Login;
                            bitacoraPaper.Procesado = false;
                            bitacoraPaper.ErrorImportacion = "Archivo ya Importado";
                            importado.Save(bitacoraPaper);

                            ArchivosImportados = true;
                        }
                        else
                        {
                            // Otherwise the file is counted for the progress text and parsed; each
                            // GetTXT call appends to the same TablaTemporal and rebinds the grid
                            // to it.
                            DireccionArchivo = FileName.FullName;
                            FileNameTXT = FileName.Name;
                            var lines1 = File.ReadAllLines(FileName.FullName);
                            // An empty file leaves TotalRegistros at the previous file's count.
                            if (lines1.Length != 0)
                            {
                                TotalRegistros = lines1.Length;
                            }

                            TablaTemporal = GetTXT(FileName.FullName, FileNameTXT, ProcesadosTextEdit.Text, ErroresTextEdit.Text, TXTButtonEdit.Text);
                            gridControl1.DataSource = TablaTemporal;

                        }
                    }

                    // The summary box appears only for a manual run with no duplicates. Otherwise,
                    // in a manual run, the duplicates dialog appears.
                    if ((!InicioAutomatico) && (!ArchivosImportados))
                    {
                        // RowCount counts all grid rows, including flagged ones, while
                        // ContadorErroresSap counts flags as tallied by GetTXT, so the two numbers
                        // overlap.
                        MessageBox.Show("Lectura de Archivo(s) Completada" + Environment.NewLine + " Total Registros: " + gridView1.RowCount + Environment.NewLine + " Errores Detectados: " + ContadorErroresSap, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    else if (!InicioAutomatico)
                    {
                        // The wait form is closed and the guard reset before the modal dialog
                        // opens; the finally block checks visibility again, so it does not close
                        // the form twice.
                        if (splashScreenManager1.IsSplashFormVisible)
                        {
                            splashScreenManager1.CloseWaitForm();
                        }
                        Cursor = Cursors.Default;
                        bEnableEvents = true;

                        // Unlike CargarArchivos, this path fills the total and error boxes of the
                        // dialog and keeps TablaTXTRegistrados afterwards.
                        xANP100023 ximportados = new xANP100023();
                        ximportados.textEditTotal.Text = gridView1.RowCount.ToString();
                        ximportados.textEditErrores.Text = ContadorErroresSap.ToString();
                        ximportados.gridControl1.DataSource = TablaTXTRegistrados;
                        ximportados.ShowDialog();

                    }
                }
                catch 
                {
                }
                finally
                {
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }

                    Cursor = Cursors.Default;
                    bEnableEvents = true;
                }
            }


            // An automatic run with parsed rows imports through the button's own handler and then
            // closes; with no rows the hidden form is left open.
            if ((InicioAutomatico) && (gridView1.RowCount > 0))
            {
                ImportarbarButton.PerformClick();
                this.Close();
            }
        }
        #endregion

        #region Eventos privados
        private void barButtonImportar_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // Importing needs parsed rows in the grid; otherwise it only reports that no file
                // is loaded.
                if ((TablaTemporal != null) && (gridView1.RowCount > 0))
                {
                    // With flagged lines an automatic run imports without asking, while a manual
                    // run imports only after the user answers Yes; GuardarImportacion still
                    // applies its own skip rules either way.
                    if (ErroresLectura)
                    {
                        if (InicioAutomatico)
                        {
                            GuardarImportacion();
                        }
                        else
                        {
                            if (MessageBox.Show("Se Detectaron errores en el archivo los cuales no se importaron" + Environment.NewLine + "¿Desea Continuar?", "Errores Detectados", MessageBoxButtons.YesNo) == DialogResult.Yes)
                            {
                                GuardarImportacion();
                            }
                        }
                    }
                    else
                    {
                        GuardarImportacion();
                    }
                }
                else
                {
                    MessageBox.Show("No se ha cargado el Archivo TXT", "Importar", MessageBoxButtons.OK);
                }
            }
            catch (Exception ex)
            {
                // Any exception is rethrown as a new one that carries only the original message
                // text.
                throw new Exception(string.Format("Error al Importar Archivo Paper: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Opens the configuration form modally; the paths already shown here are not reloaded
        /// afterwards.
        /// </summary>
        private void ConfiguracionesBarButtonItem1_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            xANP100011 xANP100011 = new xANP100011();
            xANP100011.ShowDialog();
        }

        private void ReportesBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            xANP100013 Reporte = new xANP100013();
            // Looks for an open form with the same Name; SingleOrDefault throws if more than one
            // matches. A found form is closed before the new report opens modally.
            var IsOpen = Application.OpenForms.OfType<Form>().Where(pre => pre.Name == Reporte.Name).SingleOrDefault() as Form;

            //check if form is already open
            if (IsOpen != null)
                IsOpen.Close();

            Reporte.ShowDialog();
        }

        private void TXTButtonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            // Loads a user-picked folder under the re-entry guard; on success the Importar button
            // is enabled again, since GuardarImportacion disables it after each import. Errors
            // show their message and stack trace.
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    CargarArchivos();
                    ImportarbarButton.Enabled = true;
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }

        }

        /// <summary>
        /// Highlights a row when it misses a field that GuardarImportacion requires or when its
        /// CFDI UUID is not 36 characters long; the grid raises this for each row it draws.
        /// </summary>
        private void gridView1_RowStyle(object sender, RowStyleEventArgs e)
        {
            string xCompanyRFC = string.Empty;
            string xCFDIUUID = string.Empty;
            string xPaymentUUID = string.Empty;
            string xPaymentFechaRegistroSAP = string.Empty;
            try
            {
                // If a cell value is null, ToString throws; the catch leaves that value and all
                // later ones empty, so such a row ends up highlighted.
                xCompanyRFC = string.IsNullOrEmpty(gridView1.GetRowCellValue(e.RowHandle, gridView1.Columns["CompanyRFC"]).ToString()) ? "" : gridView1.GetRowCellValue(e.RowHandle, gridView1.Columns["CompanyRFC"]).ToString();
                xCFDIUUID = string.IsNullOrEmpty(gridView1.GetRowCellValue(e.RowHandle, gridView1.Columns["CfdiUUID"]).ToString()) ? "" : gridView1.GetRowCellValue(e.RowHandle, gridView1.Columns["CfdiUUID"]).ToString();
                xPaymentUUID = string.IsNullOrEmpty(gridView1.GetRowCellValue(e.RowHandle, gridView1.Columns["PaymentUUID"]).ToString()) ? "" : gridView1.GetRowCellValue(e.RowHandle, gridView1.Columns["PaymentUUID"]).ToString();
                xPaymentFechaRegistroSAP = string.IsNullOrEmpty(gridView1.GetRowCellValue(e.RowHandle, gridView1.Columns["PaymentFechaRegistroSAP"]).ToString()) ? "" : gridView1.GetRowCellValue(e.RowHandle, gridView1.Columns["PaymentFechaRegistroSAP"]).ToString();
            }
            catch
            {
                //No se mueve
            }
            // Every check sets the same color, so a row is highlighted if any one holds; e.g. a
            // row with a 36-character UUID, a CompanyRFC and a PaymentFechaRegistroSAP keeps the
            // default look.
            if (string.IsNullOrEmpty(xCompanyRFC))
            {
                e.Appearance.BackColor = Color.FromArgb(255, 255, 183);
            }

            if (string.IsNullOrEmpty(xPaymentFechaRegistroSAP))
            {
                e.Appearance.BackColor = Color.FromArgb(255, 255, 183);
            }

            if (string.IsNullOrEmpty(xCFDIUUID) && string.IsNullOrEmpty(xPaymentUUID))
            {
                e.Appearance.BackColor = Color.FromArgb(255, 255, 183);
            }

            if (string.IsNullOrEmpty(xCFDIUUID) && !string.IsNullOrEmpty(xPaymentUUID))
            {
                e.Appearance.BackColor = Color.FromArgb(255, 255, 183);
            }


            // An empty UUID has length 0, so this check alone also catches both UUID cases above.
            if (xCFDIUUID.Length != 36)
            {
                e.Appearance.BackColor = Color.FromArgb(255, 255, 183);
            }
        }




        private void ExcelBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            using (SaveFileDialog dialog = new SaveFileDialog())
            {
                // Only .xls and .xlsx are offered; ExportToExceltoPdf picks the exporter from the
                // chosen extension.
                dialog.Filter = "Excel (2003)(.xls)|*.xls|Excel (2010) (.xlsx)|*.xlsx";
                if (dialog.ShowDialog() != System.Windows.Forms.DialogResult.Cancel)
                    ExportToExceltoPdf(dialog.FileName);
            }
        }
        #endregion

        #region Metodos privados
        /// <summary>
        /// Same scan as the Load handler but for a folder the user picks; the grid, counters and
        /// flags are reset first so results of a previous scan do not mix in.
        /// </summary>
        private void CargarArchivos()
        {

            CLS_BitacoraPaper_BAL importado = new CLS_BitacoraPaper_BAL();

            // Cancelling the folder dialog leaves the current grid and data untouched.
            if (folderBrowserDialog1.ShowDialog() == DialogResult.OK)
            {

                string folder = folderBrowserDialog1.SelectedPath;
                DireccionArchivo = folder;


                DirectoryInfo dir = new DirectoryInfo(folder);
                try
                {
                    // Unbinding and clearing the view columns removes the designer columns;
                    // TablaTemporal keeps its schema because DataTable.Clear removes rows only.
                    gridControl1.DataSource = null;
                    gridView1.ViewCaption = "...";
                    gridView1.Columns.Clear();
                    ContadorErroresSap = 0;
                    ArchivosImportados = false;
                    Excepcionvacios = false;
                    ErroresLectura = false;
                    TablaTemporal.Clear();

                    if (!splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.ShowWaitForm();
                    }
                    splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                    if (gridView1.RowCount > 0)
                    {
                        LimpiarLista();
                    }
                    // Files are visited in the order GetFiles returns them; already-imported and
                    // parsed files interleave in this one pass.
                    foreach (var FileName in dir.GetFiles("*.txt"))
                    {
                        int i = importado.ValidarArchivo(FileName.Name.ToString());
                        if (i > 0)
                        {
                            // The table is set to null after the dialog below shows it, so it is
                            // rebuilt with its Archivo column on the next already-imported file.
                            if (TablaTXTRegistrados == null)
                            {
                                TablaTXTRegistrados = new DataTable();
                                CargarTableTXT();
                            }
                            DataRow TablaRegistros = TablaTXTRegistrados.NewRow();
                            TablaRegistros[0] = FileName.Name;
                            TablaTXTRegistrados.Rows.Add(TablaRegistros);

                            CLS_BitacoraPaper_Info bitacoraPaper = new CLS_BitacoraPaper_Info();
                            bitacoraPaper.FileName = FileName.Name;
                            bitacoraPaper.FechaImportacion = DateTime.Now;
                            bitacoraPaper.UsuarioPaper = gUsuario.Login;
                            bitacoraPaper.Procesado = false;
                            bitacoraPaper.ErrorImportacion = "Archivo ya Importado";
                            importado.Save(bitacoraPaper);
                            ArchivosImportados = true;
                        }
                        else
                        {
                            var lines1 = File.ReadAllLines(FileName.FullName);
                            if (lines1.Length != 0)
                            {
                                TotalRegistros = lines1.Length;
                            }
                            DireccionArchivo = FileName.FullName;
                            FileNameTXT = FileName.Name;
                            // Files are read from the chosen folder, while the move targets still
                            // come from the configured directory boxes.
                            TablaTemporal = GetTXT(FileName.FullName, FileName.Name, ProcesadosTextEdit.Text, ErroresTextEdit.Text, TXTButtonEdit.Text);
                            gridControl1.DataSource = TablaTemporal;
                        }
                    }
                    // The summary shows only when no empty-line failure and no already-imported
                    // file occurred; otherwise the already-imported dialog opens, also when only
                    // an empty-line failure happened.
                    if ((!Excepcionvacios) && (!ArchivosImportados))
                    {
                        MessageBox.Show("Lectura de Archivo(s) Completada" + Environment.NewLine + " Total Registros: " + gridView1.RowCount + Environment.NewLine + " Errores Detectados: " + ContadorErroresSap, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    else
                    {

                        if (splashScreenManager1.IsSplashFormVisible)
                        {
                            splashScreenManager1.CloseWaitForm();
                        }
                        Cursor = Cursors.Default;
                        bEnableEvents = true;

                        xANP100023 ximportados = new xANP100023();
                        ximportados.gridControl1.DataSource = TablaTXTRegistrados;
                        ximportados.ShowDialog();

                        // Dropping the table makes the next scan start a fresh list.
                        TablaTXTRegistrados = null;
                    }
                }
                finally
                {
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }

                    Cursor = Cursors.Default;
                    bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Saves each TablaTemporal row that passes the skip rules below: a row VerificarUUID finds
        /// is updated, any other is inserted; afterwards a log is written per file and the Importar
        /// button is disabled.
        /// </summary>
        private void GuardarImportacion()
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                contador = 1;
                Cursor = Cursors.WaitCursor;
                try
                {

                    if (!splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.ShowWaitForm();
                    }

                    splashScreenManager1.SetWaitFormCaption("Por favor espere...");

                    // Lets the wait form paint before the blocking loop.
                    Application.DoEvents();

                    // Progress text divides by gridView1.RowCount while the loop walks
                    // TablaTemporal; skipped rows still advance the counter, e.g. with 10 rows a
                    // skipped third row shows 3 de 10.
                    foreach (DataRow Row in TablaTemporal.Rows)
                    {
                        // A row missing CfdiFechaRegistroSAP, PaymentFechaRegistroSAP or
                        // CompanyRFC is skipped; GetTXT flags the same three fields.
                        if (string.IsNullOrEmpty(Row["CfdiFechaRegistroSAP"].ToString()))
                        {
                            splashScreenManager1.SetWaitFormDescription("Importando Informacion........." + contador + " de " + gridView1.RowCount);
                            contador++;
                            continue;
                        }

                        if (string.IsNullOrEmpty(Row["PaymentFechaRegistroSAP"].ToString()))
                        {
                            splashScreenManager1.SetWaitFormDescription("Importando Informacion........." + contador + " de " + gridView1.RowCount);
                            contador++;
                            continue;
                        }
                        if (string.IsNullOrEmpty(Row["CompanyRFC"].ToString()))
                        {
                            splashScreenManager1.SetWaitFormDescription("Importando Informacion........." + contador + " de " + gridView1.RowCount);
                            contador++;
                            continue;
                        }

                        // An empty CFDIUUID is still saved for an "AP" row that has a VendorRFC.
                        // Other rows with a UUID length error or an "AP" row without VendorRFC are skipped.
                        if (string.IsNullOrEmpty(Row["CFDIUUID"].ToString()))
                        {
                            // The indexer falls back to a case-insensitive column match when no
                            // exact-case name exists, so CFDIUUID reads the CfdiUUID column.
                            if ((Row["DocumentCode"].ToString() != "AP") || string.IsNullOrEmpty(Row["VendorRFC"].ToString()))
                            {
                                splashScreenManager1.SetWaitFormDescription("Importando Informacion........." + contador + " de " + gridView1.RowCount);
                                contador++;
                                continue;
                            }

                        }
                        else if ((Row["CFDIUUID"].ToString().Length != 36) || ((Row["DocumentCode"].ToString() == "AP") && string.IsNullOrEmpty(Row["VendorRFC"].ToString())))
                        {
                            splashScreenManager1.SetWaitFormDescription("Importando Informacion........." + contador + " de " + gridView1.RowCount);
                            contador++;
                            continue;
                        }

                        // The lookup key is the CFDI registration number, the document code and
                        // the payment registration number; 0 means no stored row, any other value
                        // is the id to update.
                        int IdGenerado = PaperBAL.VerificarUUID(Row["CfdiNumRegistroSAP"].ToString(), Row["DocumentCode"].ToString(), Row["PaymentNumRegistroSAP"].ToString());

                        if (IdGenerado == 0)
                        {
                            PaperBAL.Insertar(Row);
                        }
                        else
                        {
                            PaperBAL.Update(Row, IdGenerado);
                        }

                        splashScreenManager1.SetWaitFormDescription("Importando Informacion........." + contador + " de " + gridView1.RowCount);
                        // The counter grows only while it is within the row count, e.g. with 5
                        // saved rows it goes 1 to 6 and stops there.
                        if (contador <= TablaTemporal.Rows.Count)
                        {
                            contador++;
                        }
                    }

                    splashScreenManager1.SetWaitFormDescription("Guardando Bitacora.........");
                    // The log covers every file in TablaTemporal, including its rows skipped
                    // above.
                    GuardarBitacora();


                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }

                    Cursor = Cursors.Default;
                    bEnableEvents = true;

                    if (!InicioAutomatico)
                    {
                        MessageBox.Show("Comprobantes Importados Satisfactoriamente", "Importar", MessageBoxButtons.OK);
                    }

                    // Stays disabled until a new folder is loaded through TXTButtonEdit.
                    ImportarbarButton.Enabled = false;
                }
                catch (Exception ex)
                {
                    // On failure the wait form, cursor and guard are restored and the error is
                    // shown; GuardarBitacora is not reached, so no log is written for this
                    // attempt.
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                    Cursor = Cursors.Default;
                    bEnableEvents = true;
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
        }

        /// <summary>
        /// Deletes every visible row from the last index down, so lower indexes stay valid while
        /// deleting, then binds the grid to the now-null table.
        /// </summary>
        private void LimpiarLista()
        {
            int filas = gridView1.RowCount - 1;
            TablaTemporal = null;
            for (int i = filas; i >= 0; i--)
            {
                gridView1.DeleteRow(i);


            }

            gridControl1.DataSource = TablaTemporal;

        }

        /// <summary>
        /// Parses one fixed-width file line by line, appending one row per line to TablaTemporal
        /// with an Errores text listing missing or malformed fields, and passes the file path to
        /// MoverArchivos when done.
        /// </summary>
        private DataTable GetTXT(string FileOpen, string Filename, string DirectorioProcesados, string DirectorioErrores, string DirectorioFile)
        {
            string ReadLine = string.Empty;
            Boolean ErroresFiltrado;
            int linea = 0;
            // The reader is opened before the try, so a missing or locked file throws to the
            // caller with no rows added and no move.
            StreamReader srArchivo = new StreamReader(FileOpen);
            try
            {
                ContLinea = 0;
                while ((ReadLine = srArchivo.ReadLine()) != null)
                {

                    DataRow Registro = TablaTemporal.NewRow();
                    // ErroresFiltrado stays true until the first flag on this line; the company
                    // RFC, UUID and UUID-length checks add to ContadorErroresSap only while it is
                    // true, while both date checks and the VendorRFC check always add. E.g. empty
                    // CompanyRFC and empty UUID with both dates present adds 1.
                    ErroresFiltrado = true;

                    ContLinea++;
                    linea++;
                    Registro["Errores"] = string.Empty;
                    // Offsets are zero-based, so characters 78 to 93 hold the company RFC. The
                    // last field ends at 490, and a shorter line makes Substring throw, sending
                    // the whole file to the catch.
                    if (string.IsNullOrEmpty(ReadLine.Substring(78, 16).TrimEnd()))
                    {
                        Registro["Errores"] = " Sin RFCCompany,";
                        if (ErroresFiltrado == true)
                        {
                            ContadorErroresSap++;
                            ErroresLectura = true;
                        }
                        ErroresFiltrado = false;
                    }

                    if (string.IsNullOrEmpty(ReadLine.Substring(257, 50).TrimEnd()))
                    {
                        Registro["Errores"] = Registro["Errores"].ToString() + " Sin CFDIUUD,";
                        if (ErroresFiltrado == true)
                        {
                            ContadorErroresSap++;
                            ErroresLectura = true;
                        }
                        ErroresFiltrado = false;
                    }

                    if (string.IsNullOrEmpty(ReadLine.Substring(354, 10).TrimEnd()))
                    {
                        Registro["Errores"] = Registro["Errores"].ToString() + "Sin CfdiFechaRegistroSAP,";
                        ErroresFiltrado = false;
                        ContadorErroresSap++;
                        ErroresLectura = true;
                    }

                    if (string.IsNullOrEmpty(ReadLine.Substring(460, 10).TrimEnd()))
                    {
                        Registro["Errores"] = Registro["Errores"].ToString() + " Sin PaymentFechaRegistroSAP";
                        ErroresFiltrado = false;
                        ContadorErroresSap++;
                        ErroresLectura = true;
                    }

                    // VendorRFC is required only when DocumentCode is AP.
                    if ((ReadLine.Substring(0, 2).TrimEnd() == "AP") && (string.IsNullOrEmpty(ReadLine.Substring(239, 16).TrimEnd())))
                    {
                        Registro["Errores"] = Registro["Errores"].ToString() + " Sin VendorRFC";
                        ErroresFiltrado = false;
                        ContadorErroresSap++;
                        ErroresLectura = true;
                    }

                    // An empty UUID fails here too, so it gets both the missing-UUID and the
                    // length message.
                    if (ReadLine.Substring(257, 50).TrimEnd().Length != 36)
                    {
                        Registro["Errores"] = Registro["Errores"].ToString() + " El tamaño del CFDIUUD no coincide con el tamaño de 36,";
                        if (ErroresFiltrado == true)
                        {
                            ContadorErroresSap++;
                            ErroresLectura = true;
                        }
                        ErroresFiltrado = false;
                    }


                    // Each field is the right-trimmed slice of its fixed range; TrimEnd never
                    // returns null, so the empty-string branch yields the same value.
                    Registro["DocumentCode"] = string.IsNullOrEmpty(ReadLine.Substring(0, 2).TrimEnd()) ? "" : ReadLine.Substring(0, 2).TrimEnd(); //DocumentCode
                    Registro["ReceptionDate"] = string.IsNullOrEmpty(ReadLine.Substring(2, 10).TrimEnd()) ? "" : ReadLine.Substring(2, 10).TrimEnd(); //ReceptionDate
                    Registro["BatchNumber"] = string.IsNullOrEmpty(ReadLine.Substring(12, 2).TrimEnd()) ? "" : ReadLine.Substring(12, 2).TrimEnd(); //BatchNumber
                    Registro["CompanyCode"] = string.IsNullOrEmpty(ReadLine.Substring(14, 4).TrimEnd()) ? "" : ReadLine.Substring(14, 4).TrimEnd(); //CompanyCode
                    Registro["CompanyName"] = string.IsNullOrEmpty(ReadLine.Substring(18, 60).TrimEnd()) ? "" : ReadLine.Substring(18, 60).TrimEnd(); //CompanyName
                    Registro["CompanyRFC"] = string.IsNullOrEmpty(ReadLine.Substring(78, 16).TrimEnd()) ? "" : ReadLine.Substring(78, 16).TrimEnd();//CompanyRFC
                    Registro["CustomerNumber"] = string.IsNullOrEmpty(ReadLine.Substring(94, 14).TrimEnd()) ? "" : ReadLine.Substring(94, 14).TrimEnd();//CustomerNumber
                    Registro["CustomerName"] = string.IsNullOrEmpty(ReadLine.Substring(108, 50).TrimEnd()) ? "" : ReadLine.Substring(108, 50).TrimEnd();//CustomerName
                    Registro["CustomerRFC"] = string.IsNullOrEmpty(ReadLine.Substring(158, 16).TrimEnd()) ? "" : ReadLine.Substring(158, 16).TrimEnd();//CustomerRFC
                    Registro["VendorNumber"] = string.IsNullOrEmpty(ReadLine.Substring(174, 15).TrimEnd()) ? "" : ReadLine.Substring(174, 15).TrimEnd();//VendorNumber
                    Registro["VendorName"] = string.IsNullOrEmpty(ReadLine.Substring(189, 50).TrimEnd()) ? "" : ReadLine.Substring(189, 50).TrimEnd();//VendorName
                    Registro["VendorRFC"] = string.IsNullOrEmpty(ReadLine.Substring(239, 16).TrimEnd()) ? "" : ReadLine.Substring(239, 16).TrimEnd();//VendorRFC
                    Registro["CfdiDocumentType"] = string.IsNullOrEmpty(ReadLine.Substring(255, 2).TrimEnd()) ? "" : ReadLine.Substring(255, 2).TrimEnd();//CfdiDocumentType
                    Registro["CfdiUUID"] = string.IsNullOrEmpty(ReadLine.Substring(257, 50).TrimEnd()) ? "" : ReadLine.Substring(257, 50).TrimEnd();//CfdiUUID
                    // The amount columns are typed double: an empty slice stores 0, other text is
                    // converted by the column, and text that cannot convert throws into the catch.
                    if ((string.IsNullOrEmpty(ReadLine.Substring(307, 19).TrimEnd())))
                    {
                        Registro["CfdiMontoTotal"] = 0;
                    }
                    else
                    {
                        Registro["CfdiMontoTotal"] = ReadLine.Substring(307, 19).TrimEnd();
                    }

                    Registro["CfdiMoneda"] = string.IsNullOrEmpty(ReadLine.Substring(326, 3).TrimEnd()) ? "" : ReadLine.Substring(326, 3).TrimEnd();//CfdiMoneda
                    // The column is named CfdiTipodecambio; the indexer matches it
                    // case-insensitively.
                    Registro["CfdiTipodeCambio"] = string.IsNullOrEmpty(ReadLine.Substring(329, 9).TrimEnd()) ? "" : ReadLine.Substring(329, 9).TrimEnd();//CfdiTipodeCambio
                    // Stored under fdiTaxCode, the name CargarTabla gives the column and the
                    // FieldName the grid's CfdiTaxCode column binds to.
                    Registro["fdiTaxCode"] = string.IsNullOrEmpty(ReadLine.Substring(338, 2).TrimEnd()) ? "" : ReadLine.Substring(338, 2).TrimEnd();//CfdiTaxCode
                    Registro["CfdiPaymentTerms"] = string.IsNullOrEmpty(ReadLine.Substring(340, 4).TrimEnd()) ? "" : ReadLine.Substring(340, 4).TrimEnd();//CfdiPaymentTerms
                    Registro["CfdiNumRegistroSAP"] = string.IsNullOrEmpty(ReadLine.Substring(344, 10).TrimEnd()) ? "" : ReadLine.Substring(344, 10).TrimEnd();//CfdiNumRegistroSAP
                    Registro["CfdiFechaRegistroSAP"] = string.IsNullOrEmpty(ReadLine.Substring(354, 10).TrimEnd()) ? "" : ReadLine.Substring(354, 10).TrimEnd();//CfdiFechaRegistroSAP
                    Registro["PaymentBanckName"] = string.IsNullOrEmpty(ReadLine.Substring(364, 5).TrimEnd()) ? "" : ReadLine.Substring(364, 5).TrimEnd();//PaymentBanckName
                    Registro["PaymentUUID"] = string.IsNullOrEmpty(ReadLine.Substring(369, 50).TrimEnd()) ? "" : ReadLine.Substring(369, 50).TrimEnd();//PaymentUUID
                    if ((string.IsNullOrEmpty(ReadLine.Substring(419, 19).TrimEnd())))
                    {
                        Registro["PaymentMontoTotal"] = 0;
                    }
                    else
                    {
                        Registro["PaymentMontoTotal"] = ReadLine.Substring(419, 19).TrimEnd();
                    }
                    Registro["PaymentMoneda"] = string.IsNullOrEmpty(ReadLine.Substring(438, 3).TrimEnd()) ? "" : ReadLine.Substring(438, 3).TrimEnd();//PaymentMoneda
                    Registro["PaymentTipodeCambio"] = string.IsNullOrEmpty(ReadLine.Substring(441, 9).TrimEnd()) ? "" : ReadLine.Substring(441, 9).TrimEnd();//PaymentTipodeCambio
                    Registro["PaymentNumRegistroSAP"] = string.IsNullOrEmpty(ReadLine.Substring(450, 10).TrimEnd()) ? "" : ReadLine.Substring(450, 10).TrimEnd();//PaymentNumRegistroSAP
                    Registro["PaymentFechaRegistroSAP"] = string.IsNullOrEmpty(ReadLine.Substring(460, 10).TrimEnd()) ? "" : ReadLine.Substring(460, 10).TrimEnd();//PaymentFechaRegistroSAP
                    Registro["ProfitCenter"] = string.IsNullOrEmpty(ReadLine.Substring(470, 4).TrimEnd()) ? "" : ReadLine.Substring(470, 4).TrimEnd();//ProfitCenter
                    Registro["InvoiceDocNum"] = string.IsNullOrEmpty(ReadLine.Substring(474, 16).TrimEnd()) ? "" : ReadLine.Substring(474, 16).TrimEnd();//InvoiceDocNum

                    Registro["FileName"] = Filename;
                    // 1-based line number within this file; GuardarBitacora converts it to int for
                    // the log detail.
                    Registro["Linea"] = linea;

                    TablaTemporal.Rows.Add(Registro);
                    // TotalRegistros is the line count the caller read just before this call.
                    splashScreenManager1.SetWaitFormDescription("Cargardo Comprobantes..." + ContLinea + "...de.." + TotalRegistros);
                }
            }
            catch
            {
                // Any parse error drops the rows read so far from this file. Rows from earlier
                // files in the same scan stay in the shared table.
                foreach (DataRow Fila in TablaTemporal.Select(string.Format("FileName='{0}'", Filename.Replace("'", "''"))))
                {
                    TablaTemporal.Rows.Remove(Fila);
                }
                // ReadLine still holds the failing line; empty means a blank line caused the
                // failure, the only case that shows a message and sets Excepcionvacios.
                if (string.IsNullOrEmpty(ReadLine))
                {
                    MessageBox.Show("El archivo contiene lineas vacias, por favor verifique el archivo", "Error", MessageBoxButtons.OK);
                    Excepcionvacios = true;

                }

                srArchivo.Close();
                srArchivo.Dispose();

                // A file that fails is passed to MoverArchivos with the errors directory.
                PaperBAL.MoverArchivos(DirectorioErrores, FileOpen, "TXT");
            }
            finally
            {
                srArchivo.Close();
                srArchivo.Dispose();

                PaperBAL.MoverArchivos(DirectorioProcesados, FileOpen, "TXT");
            }

            // Returns the shared table itself, so callers assigning it to TablaTemporal keep
            // working on the one table.
            return TablaTemporal;
        }

        /// <summary>
        /// These names are the keys GetTXT, GuardarImportacion, GuardarBitacora and the grid's
        /// FieldNames use; untyped columns hold strings and the two amount columns hold doubles.
        /// </summary>
        private void CargarTabla()
        {
            TablaTemporal.Columns.Add("DocumentCode");
            TablaTemporal.Columns.Add("ReceptionDate");
            TablaTemporal.Columns.Add("BatchNumber");
            TablaTemporal.Columns.Add("CompanyCode");
            TablaTemporal.Columns.Add("CompanyName");
            TablaTemporal.Columns.Add("CompanyRFC");
            TablaTemporal.Columns.Add("CustomerNumber");
            TablaTemporal.Columns.Add("CustomerName");
            TablaTemporal.Columns.Add("CustomerRFC");
            TablaTemporal.Columns.Add("VendorNumber");
            TablaTemporal.Columns.Add("VendorName");
            TablaTemporal.Columns.Add("VendorRFC");
            TablaTemporal.Columns.Add("CfdiDocumentType");
            TablaTemporal.Columns.Add("CfdiUUID");
            TablaTemporal.Columns.Add("CfdiMontoTotal", typeof(double));
            TablaTemporal.Columns.Add("CfdiMoneda");
            TablaTemporal.Columns.Add("CfdiTipodecambio");
            TablaTemporal.Columns.Add("fdiTaxCode");
            TablaTemporal.Columns.Add("CfdiPaymentTerms");
            TablaTemporal.Columns.Add("CfdiNumRegistroSAP");
            TablaTemporal.Columns.Add("CfdiFechaRegistroSAP");
            TablaTemporal.Columns.Add("PaymentBanckName");
            TablaTemporal.Columns.Add("PaymentUUID");
            TablaTemporal.Columns.Add("PaymentMontoTotal", typeof(double));
            TablaTemporal.Columns.Add("PaymentMoneda");
            TablaTemporal.Columns.Add("PaymentTipodeCambio");
            TablaTemporal.Columns.Add("PaymentNumRegistroSAP");
            TablaTemporal.Columns.Add("PaymentFechaRegistroSAP");
            TablaTemporal.Columns.Add("ProfitCenter");
            TablaTemporal.Columns.Add("InvoiceDocNum");
            TablaTemporal.Columns.Add("Errores");
            TablaTemporal.Columns.Add("FileName");
            TablaTemporal.Columns.Add("Linea");
            TablaTemporal.Columns.Add("MotivoCambio");

        }

        private void CargarTableTXT()
        {
            // Addressed by index 0 when skipped file names are added.
            TablaTXTRegistrados.Columns.Add("Archivo");
        }


        /// <summary>
        /// Exports the grid in the format given by the file extension, opens the file with its
        /// associated program and confirms.
        /// </summary>
        private void ExportToExceltoPdf(string FileName)
        {
            // Lower-casing lets a name like REPORT.XLSX select the xlsx branch.
            string FileExtenshion = new FileInfo(FileName).Extension.ToLowerInvariant();


            gridView1.OptionsPrint.PrintFooter = false;
            gridView1.OptionsPrint.UsePrintStyles = false;
            gridView1.OptionsPrint.AutoWidth = false;

            gridView1.OptionsPrint.ExpandAllDetails = true;
            gridView1.OptionsPrint.ExpandAllGroups = true;
            gridView1.OptionsBehavior.AutoPopulateColumns = true;
            // Columns are sized to their content, and with print AutoWidth off those widths carry
            // into the export.
            gridView1.BestFitColumns();

            // These options apply only to the .xlsx branch: cell values are written as text into
            // one single file.
            XlsxExportOptions options = new XlsxExportOptions(TextExportMode.Text);
            options.ExportMode = XlsxExportMode.SingleFile;

            switch (FileExtenshion)
            {

                case ".xls":

                    gridControl1.ExportToXls(FileName);
                    break;
                case ".xlsx":

                    gridControl1.ExportToXlsx(FileName, options);
                    break;
                case ".pdf":

                    gridControl1.ExportToPdf(FileName);
                    break;

                // Any other extension exports nothing, so the check below reports a failure unless
                // a file of that name already existed.
                default:
                    break;
            }

            if (File.Exists(FileName))
            {
                try
                {
                    // Opens the file with the program associated with its extension.
                    Process.Start(FileName);
                }
                catch
                {
                    System.Windows.Forms.MessageBox.Show("El archivo no se pudo abrir." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                }
            }

            else
            {
                System.Windows.Forms.MessageBox.Show("El archivo no se pudo guardar." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                return;
            }
            // This shows once the file is saved, even after a failed open.
            MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK);
        }


        /// <summary>
        /// Writes one log header per distinct file name in TablaTemporal, each with one detail
        /// entry per row of that file.
        /// </summary>
        private void GuardarBitacora()
        {
            DataTable TablaFileName = new DataTable();
            CLS_BitacoraPaper_Info bitacoraPaper = new CLS_BitacoraPaper_Info();
            CLS_BitacoraPaper_BAL bitacoraPaperReg = new CLS_BitacoraPaper_BAL();
            CLS_BitacoraPaperDet_Info bitacoraPaperDet = new CLS_BitacoraPaperDet_Info();
            List<CLS_BitacoraPaperDet_Info> detalles = new List<CLS_BitacoraPaperDet_Info>();

            // utilizamos el arreglo con los filtros necesarios
            foreach (DataRow item in TablaTemporal.DefaultView.ToTable(/*distinct*/ true, "FileName").Rows)
            {
                // A fresh detail list per file; the single header object is overwritten for each
                // file, and Save is called before the next file changes it.
                detalles = new List<CLS_BitacoraPaperDet_Info>();

                bitacoraPaper.FileName = item[0].ToString();
                bitacoraPaper.FechaImportacion = DateTime.Now;
                bitacoraPaper.UsuarioPaper = gUsuario.Login;
                bitacoraPaper.Procesado = true;
                bitacoraPaper.ErrorImportacion = "";

                DataRow[] foundRowsFileName;
                // Quotes in the name are doubled for the filter syntax, e.g. a'b.txt becomes
                // FileName='a''b.txt'.
                foundRowsFileName = TablaTemporal.Select(string.Format("FileName='{0}'", item[0].ToString().Replace("'", "''")));

                for (int DM = 0; DM < foundRowsFileName.Length; DM++)
                {
                    bitacoraPaperDet = new CLS_BitacoraPaperDet_Info();

                    string CFDIUUID = foundRowsFileName[DM]["CfdiUUID"].ToString();
                    bitacoraPaperDet.Origen = foundRowsFileName[DM]["DocumentCode"].ToString();
                    bitacoraPaperDet.CfdiUUID = CFDIUUID;
                    bitacoraPaperDet.CFDINumRegistroSAP = foundRowsFileName[DM]["CFDINumRegistroSAP"].ToString();
                    bitacoraPaperDet.PaymentNumRegistroSAP = foundRowsFileName[DM]["PaymentNumRegistroSAP"].ToString();
                    // A detail is marked imported only when the row's Errores text is empty;
                    // otherwise that text is logged as the error.
                    if (string.IsNullOrEmpty(foundRowsFileName[DM]["Errores"].ToString()))
                    {
                        bitacoraPaperDet.Importado = true;
                        bitacoraPaperDet.ErrorPaper = "";
                        bitacoraPaperDet.Linea = Convert.ToInt32(foundRowsFileName[DM]["Linea"]);
                    }
                    else
                    {
                        bitacoraPaperDet.Importado = false;
                        bitacoraPaperDet.ErrorPaper = foundRowsFileName[DM]["Errores"].ToString();
                        bitacoraPaperDet.Linea = Convert.ToInt32(foundRowsFileName[DM]["Linea"]);
                    }
                    detalles.Add(bitacoraPaperDet);
                }

                bitacoraPaper.Detalles = detalles;
                bitacoraPaperReg.Save(bitacoraPaper);

            }
        }



        #endregion
    }


}
