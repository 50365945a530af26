/*
 * Lets users view, add, delete and bulk-import vendor exclusion records, shown in a DevExpress
 * grid that CargarProveedores reloads from CLS_ExcluirProveedoresAndErroresBAL after every change.
 * Records can be imported from two sources. One is the table returned by
 * CLS_PProveedores_BAL.GetProveedoresE. The other is the first sheet of a user-chosen .xlsx file,
 * which BorderTemp first reformats into a temporary copy through Excel interop and GetExcel then
 * reads with ClosedXML. Both import handlers save a row only when ValidarProveedorExcluido returns
 * 0 for its tax ID and vendor number, and both use the inherited bEnableEvents flag with a wait
 * form to block a second run while one is in progress.
 */
using DevExpress.XtraBars;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper.Catalogos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.Catalogos;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ClosedXML.Excel;
using Microsoft.Office.Interop.Excel;
using LORVAVEX.MINETRA.WinForms.Common;
using OpenFileDialog = System.Windows.Forms.OpenFileDialog;

namespace AuditaNET.Forms.Paper
{
    public class xANP100036 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        public xANP100036()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Binds the grid before the check-mark selection helper is attached to gridView1, so the
        /// helper works over rows that are already loaded.
        /// </summary>
        private void xANP100036_Load(object sender, EventArgs e)
        {
            FormNameBarStaticItem.Caption = Name;
            CargarProveedores();
            TempGridCheckMarkSelection = new GridCheckMarksSelection(gridView1);
        }

        /// <summary>
        /// The dialog is modal, so the reload only runs after xANP100037 closes and picks up
        /// whatever it saved.
        /// </summary>
        private void barButtonItemAgregar_ItemClick(object sender, ItemClickEventArgs e)
        {
            xANP100037 frm = new xANP100037();
            frm.ShowDialog();
            CargarProveedores();
        }

        #region "Importacion Proveeores Xl"
        /// <summary>
        /// Holds the DataTable currently bound to gridControl1; CargarProveedores replaces it on
        /// each reload.
        /// </summary>
        DataTable DtProveedores = null; 
        /// <summary>
        /// Holds the last table read from GetProveedoresE; both import handlers overwrite it.
        /// </summary>
        DataTable DtProvTEMP = null;

        /// <summary>
        /// Objeto temporal que guarda la lista de los checks seleccionados
        /// </summary>
        private GridCheckMarksSelection TempGridCheckMarkSelection;

        /// <summary>
        /// Holds the first sheet of the most recently imported workbook, as read by GetExcel.
        /// </summary>
        DataTable DtProv;

        /// <summary>
        /// Imports vendors from GetProveedoresE, reading the TaxNumber1, Vendor and Name columns of
        /// each row, and reports how many were saved.
        /// </summary>
        private void barButtonItemImportar_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (MessageBox.Show("¿Desea Iniciar el proceco de importacion?", "Importar", MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    // When bEnableEvents is already false another operation is running and the
                    // click does nothing, without any message.
                    if (bEnableEvents)
                    {
                        bEnableEvents = false;

                        Cursor = System.Windows.Forms.Cursors.WaitCursor;
                        if (!splashScreenManager1.IsSplashFormVisible) splashScreenManager1.ShowWaitForm();
                        // DoEvents lets the wait form paint before the loop below blocks the UI
                        // thread.
                        Application.DoEvents();

                        CLS_ExcluirProveedoresAndErroresBAL oProveedores = new CLS_ExcluirProveedoresAndErroresBAL();
                        CLS_ExcluirProveedoresAndErrores_Info oInfoEp = new CLS_ExcluirProveedoresAndErrores_Info();
                        CLS_PProveedores_BAL ProovBAL = new CLS_PProveedores_BAL();
                        var ProovInfo = new CLS_PProveedores_Info();

                        DtProvTEMP = ProovBAL.GetProveedoresE();
                        int i = 0;

                        splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                        foreach (DataRow dataRow in DtProvTEMP.Rows)
                        {
                            splashScreenManager1.SetWaitFormDescription("Importando Proveedores...");

                            // A fresh info object for each row keeps each saved record from
                            // carrying fields set for the row before.
                            oInfoEp = new CLS_ExcluirProveedoresAndErrores_Info();

                            // Only rows for which ValidarProveedorExcluido returns 0 are saved and
                            // counted; any other result skips the row.
                            if (oProveedores.ValidarProveedorExcluido((dataRow["TaxNumber1"].ToString()), dataRow["Vendor"].ToString()) == 0)
                            {
                                i++;
                                oInfoEp.NumProveedor = dataRow["Vendor"].ToString();
                                oInfoEp.RFCProveedor = dataRow["TaxNumber1"].ToString();
                                oInfoEp.Proveedor = dataRow["Name"].ToString();
                                oInfoEp.MotivoExclusion = "Importar Proveedores que incian con (E)";
                                oInfoEp.TipoExclusion = CLS_ExcluirProveedoresAndErrores_Info.TipoExclusionPaper.Excluido.ToString();

                                oProveedores.Save(oInfoEp);
                            }
                        }

                        if (splashScreenManager1.IsSplashFormVisible)
                        {
                            splashScreenManager1.CloseWaitForm();
                            Cursor = System.Windows.Forms.Cursors.Default;
                        }

                        // The flag must be restored here, or both import buttons stay inert for
                        // the life of the form.
                        bEnableEvents = true;
                        Cursor = System.Windows.Forms.Cursors.Default;
                        // With i at 0 the "none found" message is shown, otherwise the count, e.g.
                        // three saved rows give "Se encontraron 3 Proveedores".
                        if (i == 0)
                        {
                            MessageBox.Show("No se encontraron Nuevos" + Environment.NewLine + " Proveedores que Inicien con (E)", "Guardar", MessageBoxButtons.OK);
                        }
                        else
                        {
                            MessageBox.Show("Se encontraron " + i.ToString() + " Proveedores", "Guardar", MessageBoxButtons.OK);
                        }
                        CargarProveedores();
                    }
                }
                else
                {
                    MessageBox.Show("Importacion Cancelada", "Importar", MessageBoxButtons.OK);
                }
            }
            catch (Exception ex)
            {
                // Undoes the wait form, cursor and flag changes so a failed import leaves the form
                // usable, then shows the exception text.
                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                    Cursor = System.Windows.Forms.Cursors.Default;
                }
                bEnableEvents = true;
                Cursor = System.Windows.Forms.Cursors.Default;
                MessageBox.Show("No ha sido posible completar la importacion: " + ex.Message, "Importar", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Deletes every checked row by its NUM_DOC value after one confirmation, then clears the
        /// checks and reloads the grid.
        /// </summary>
        private void barButtonItemELiminar_ItemClick(object sender, ItemClickEventArgs e)
        {
            var N_Proveedores = new CLS_ExcluirProveedoresAndErroresBAL();

            if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
            {
                if (MessageBox.Show("¿Desea Eliminar el Registro?", "Eliminar", MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    // GetSelectedRow(i) walks the checked rows in the helper's own order, and each
                    // is cast to DataRowView because the grid is bound to a DataTable.
                    for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                    {
                        int CodProveedor;
                        // Convert.ToInt32 throws when NUM_DOC does not hold an integer.
                        CodProveedor = Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["NUM_DOC"].ToString());
                        N_Proveedores.Delete(CodProveedor);
                    }

                    MessageBox.Show("Registros Eliminados", "Eliminar", MessageBoxButtons.OK);
                    // The selection is cleared before the reload, because the checked rows belong
                    // to the DataTable that CargarProveedores is about to replace.
                    TempGridCheckMarkSelection.ClearSelection();
                    CargarProveedores();
                }
                else
                {
                    MessageBox.Show("Eliminacion Cancelada", "Eliminar", MessageBoxButtons.OK);
                }
            }
            else
            {
                MessageBox.Show("No se ha seleccionado ningun Registro", "Eliminar", MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Uses a new BAL instance on every call and rebinds the grid to the freshly returned
        /// table, which is also kept in DtProveedores.
        /// </summary>
        private void CargarProveedores()
        {
            var oProveedores = new CLS_ExcluirProveedoresAndErroresBAL();

            DtProveedores = oProveedores.GetExclusionProveedor();
            gridControl1.DataSource = DtProveedores;
        }


        /// <summary>
        /// Builds a formatted temporary copy of Direccion\NombreArchivo named "Temp" plus the file
        /// name, then reads every sheet of that copy into one DataTable each. The first row of a
        /// sheet supplies the column names and later rows become data rows. Any exception is
        /// rethrown with a "CLS_Excel.GetExcelDataXLSX:" prefix after being written to the console.
        /// </summary>
        public DataSet GetExcel(string FileName, string Direccion, string NombreArchivo)
        {
            try
            {
                var MostarEncabezado = true;
                var Nombre =
                    "Temp" +
                    NombreArchivo;

                var ArchivoBase =
                    System.IO.Path.Combine(Direccion,
                                    NombreArchivo);

                var ArchivoTemporal = Path.Combine(Direccion, Nombre);

                // BorderTemp must finish before ClosedXML opens the copy, since the XLWorkbook
                // below reads ArchivoTemporal rather than the user's file.
                BorderTemp(ArchivoBase, ArchivoTemporal);

                using (var wb = new XLWorkbook(ArchivoTemporal))
                {
                    var qtdPlanilhas = wb.Worksheets.Count();
                    int rowEmpty = 1;

                    var ds =
                        new DataSet();

                    for (var p = 1; p <= qtdPlanilhas; p++)
                    {
                        var pls = wb.Worksheet(p);
                        var dt =
                            new DataTable();
                        // Reset for each sheet so that every sheet's own first row becomes its
                        // header.
                        MostarEncabezado = true;

                        foreach (var row in pls.Rows())
                        {
                            rowEmpty = rowEmpty + 1;
                            if (rowEmpty == 20)
                            {
                                rowEmpty = 12;
                            }

                            // Example: rows "Vendor | Tax ID | Vendor Name" then "V01 | T01 | N01"
                            // give three columns with those names and one data row holding V01,
                            // T01 and N01.
                            if (MostarEncabezado)
                            {
                                foreach (var cell in row.Cells())
                                {
                                    // A header text that repeats within the row makes Columns.Add
                                    // throw DuplicateNameException, which reaches the catch below.
                                    dt.Columns.Add(
                                        cell.Value.ToString());
                                }

                                MostarEncabezado = false;
                            }
                            else
                            {
                                // A blank row is appended first and then filled cell by cell
                                // through index i. A row with more cells than the header row makes
                                // the indexer throw once i passes the last column.
                                dt.Rows.Add();
                                var i = 0;
                                foreach (var cell in row.Cells())
                                {

                                    // Formula cells store the cell value object as it is, and all
                                    // other cells store its string form.
                                    if (cell.HasFormula)
                                    {
                                        dt.Rows[dt.Rows.Count - 1][i] = cell.Value;
                                    }
                                    else
                                    {
                                        dt.Rows[dt.Rows.Count - 1][i] = cell.Value.ToString();
                                    }
                                    i++;
                                }
                            }


                        }

                        ds.Tables.Add(dt);
                    }

                    // The temporary copy is removed after every sheet is read; if reading
                    // throws, the finally block removes it.
                    if (File.Exists(ArchivoTemporal))
                    {
                        File.Delete(ArchivoTemporal);
                    }

                    return ds;
                }
            }
            catch (System.Exception ex)
            {
                string Args =
                    string.Format(
                        "CLS_Excel.GetExcelDataXLSX: {0}",
                        ex.Message);

                System.Console.WriteLine(Args);
                throw new System.Exception(Args);
            }
            finally
            {
                // The path is rebuilt from the parameters here because the locals of the try block
                // are out of scope, so the temporary copy is removed on success and on failure
                // alike.
                var ArchivoTemp = Path.Combine(Direccion, "Temp" + NombreArchivo);
                if (File.Exists(ArchivoTemp))
                {
                    File.Delete(ArchivoTemp);
                }
            }
        }



        /// <summary>
        /// Opens FileName through Excel interop with ReadOnly set (the third argument) and formats
        /// only the active sheet. It then saves the whole workbook as FileDestino and closes Excel,
        /// so the source file itself is never written.
        /// </summary>
        public void BorderTemp(string FileName, string FileDestino)
        {
            var xlApp = new Microsoft.Office.Interop.Excel.Application();

            Workbook xlWorkBook = xlApp.Workbooks.Open(FileName, 0, true, 5, "", "", true, Microsoft.Office.Interop.Excel.XlPlatform.xlWindows, "\t", false, false, 0, true, 1, 0);
            Microsoft.Office.Interop.Excel.Worksheet xlWorkSheet = (Microsoft.Office.Interop.Excel.Worksheet)xlWorkBook.ActiveSheet;

            Microsoft.Office.Interop.Excel.Range std1;
            Microsoft.Office.Interop.Excel.Range std2;

            int rowCount = xlWorkSheet.UsedRange.Rows.Count;
            int colCount = xlWorkSheet.UsedRange.Columns.Count;
            
            xlApp.Visible = false;

            // Borders one full row span at a time, e.g. with 3 used rows and 4 used columns it
            // borders A1:D1, A2:D2 and A3:D3.
            for (int i = 0; i < rowCount; i++)
            {
                std1 = xlWorkSheet.Cells[i + 1, 1];
                std2 = xlWorkSheet.Cells[i + 1, colCount];
                 xlWorkSheet.Range[std1, std2].Cells.Borders.LineStyle = XlLineStyle.xlContinuous;
            }
            // Row 1 is treated as the header row, matching GetExcel, which takes the first row of
            // each sheet as column names.
            xlWorkSheet.Rows[1].Font.Bold = 1;
            xlWorkSheet.Rows[1].HorizontalAlignment = 3;
            xlWorkSheet.Columns.AutoFit();
            xlWorkBook.SaveAs(FileDestino);
            
            xlApp.Workbooks.Close();
            xlApp.Quit();
        }

        /// <summary>
        /// Lets the user pick an .xlsx file and saves exclusions from its first sheet, which must
        /// contain "Tax ID", "Vendor" and "Vendor Name" columns.
        /// </summary>
        private void Imp_Excel_barButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                var CargarArchivo = new OpenFileDialog();

                CargarArchivo.Filter = "EXCEL|*.xlsx";

                if (CargarArchivo.ShowDialog() == DialogResult.OK)
                {
                    if (bEnableEvents)
                    {
                        bEnableEvents = false;

                        Cursor = System.Windows.Forms.Cursors.WaitCursor;

                        if (!splashScreenManager1.IsSplashFormVisible) splashScreenManager1.ShowWaitForm();
                        Application.DoEvents();

                        var NombreArchivo = Path.GetFileName(CargarArchivo.FileName);
                        var Direccion = Path.GetDirectoryName(CargarArchivo.FileName);

                        var DataSet = GetExcel(CargarArchivo.FileName, Direccion, NombreArchivo);

                        // Only Tables[0] is processed; any further sheets are read by GetExcel but
                        // ignored here.
                        if (DataSet.Tables.Count > 0)
                        {
                            DtProv = DataSet.Tables[0];

                            CLS_ExcluirProveedoresAndErroresBAL oProveedores = new CLS_ExcluirProveedoresAndErroresBAL();
                            CLS_ExcluirProveedoresAndErrores_Info oInfoEp = new CLS_ExcluirProveedoresAndErrores_Info();
                            CLS_PProveedores_BAL ProovBAL = new CLS_PProveedores_BAL();
                            var ProovInfo = new CLS_PProveedores_Info();

                            DtProvTEMP = ProovBAL.GetProveedoresE();

                            int i=0;

                            splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                            foreach (DataRow dataRow in DtProv.Rows)
                            {
                                splashScreenManager1.SetWaitFormDescription("Importando Proveedores...");

                                oInfoEp = new CLS_ExcluirProveedoresAndErrores_Info();

                                // A sheet without the "Tax ID" or "Vendor" column makes the
                                // DataRow indexer throw, which ends in the catch below with its
                                // generic message.
                                if (oProveedores.ValidarProveedorExcluido((dataRow["Tax ID"].ToString()), dataRow["Vendor"].ToString()) == 0)
                                {
                                    i++;
                                    oInfoEp.NumProveedor = dataRow["Vendor"].ToString();
                                    oInfoEp.RFCProveedor = dataRow["Tax ID"].ToString();
                                    oInfoEp.Proveedor = dataRow["Vendor Name"].ToString();
                                    oInfoEp.MotivoExclusion = "Importar Proveedores desde Excel";
                                    oInfoEp.TipoExclusion = CLS_ExcluirProveedoresAndErrores_Info.TipoExclusionPaper.Excluido.ToString();

                                    oProveedores.Save(oInfoEp);
                                }
                            }

                            if (splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.CloseWaitForm();
                                Cursor = System.Windows.Forms.Cursors.Default;
                            }

                            bEnableEvents = true;
                            Cursor = System.Windows.Forms.Cursors.Default;
                            if (i == 0)
                            {
                                MessageBox.Show("No se encontraron Nuevos" + Environment.NewLine + " Proveedores que Inicien con (E)", "Guardar", MessageBoxButtons.OK);
                            }
                            else
                            {
                                MessageBox.Show("Se encontraron " + i.ToString() + " Proveedores", "Guardar", MessageBoxButtons.OK);
                            }
                            CargarProveedores();
                        }
                        else
                        {
                            MessageBox.Show("No se ha encontrado alguna tabla para procesar", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                }

                CargarArchivo.Dispose();
            }
            catch
            {
                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                    Cursor = System.Windows.Forms.Cursors.Default;
                }

                bEnableEvents = true;
                MessageBox.Show("No ha sido posible cargar el archivo .xlsx", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                // Runs on every path, including a cancelled file dialog, so the wait form is
                // closed and bEnableEvents ends up true whether or not this handler cleared it.
                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                    Cursor = System.Windows.Forms.Cursors.Default;
                }
                bEnableEvents = true;
            }
        }
        #endregion

        #region "Diseñador"
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Releases the components created by InitializeComponent before the base form disposes
        /// itself.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates the ribbon page with its four buttons, wires each button's ItemClick to a
        /// handler above, and binds grid columns by FieldName to the table from
        /// GetExclusionProveedor. gridColumn1 binds NUM_DOC, the value the delete handler reads,
        /// and is never made visible. gridColumn2 adds a footer count of RFCProveedor values.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANP100036));
            this.gridControl1 = new DevExpress.XtraGrid.GridControl();
            this.gridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.gridColumn1 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn2 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn3 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn4 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn6 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn5 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ribbonPageHerramientas = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroupOpciones = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.barButtonItemAgregar = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonItemELiminar = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonItemImportar = new DevExpress.XtraBars.BarButtonItem();
            this.imageCollection1 = new DevExpress.Utils.ImageCollection(this.components);
            this.splashScreenManager1 = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), true, true);
            this.Imp_Excel_barButtonItem = new DevExpress.XtraBars.BarButtonItem();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.imageCollection1)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.barButtonItemAgregar,
            this.barButtonItemImportar,
            this.barButtonItemELiminar,
            this.Imp_Excel_barButtonItem});
            this.RibbonControl.LargeImages = this.imageCollection1;
            this.RibbonControl.MaxItemId = 13;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPageHerramientas});
            this.RibbonControl.Size = new System.Drawing.Size(727, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.gridControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(727, 297);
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
            // gridControl1
            // 
            this.gridControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gridControl1.Location = new System.Drawing.Point(0, 0);
            this.gridControl1.MainView = this.gridView1;
            this.gridControl1.Name = "gridControl1";
            this.gridControl1.Size = new System.Drawing.Size(727, 297);
            this.gridControl1.TabIndex = 1;
            this.gridControl1.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridView1});
            // 
            // gridView1
            // 
            this.gridView1.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.gridColumn1,
            this.gridColumn2,
            this.gridColumn3,
            this.gridColumn4,
            this.gridColumn6,
            this.gridColumn5});
            this.gridView1.GridControl = this.gridControl1;
            this.gridView1.Name = "gridView1";
            this.gridView1.OptionsView.ColumnAutoWidth = false;
            this.gridView1.OptionsView.ShowFooter = true;
            // 
            // gridColumn1
            // 
            this.gridColumn1.Caption = "ID";
            this.gridColumn1.FieldName = "NUM_DOC";
            this.gridColumn1.Name = "gridColumn1";
            this.gridColumn1.OptionsColumn.AllowEdit = false;
            // 
            // gridColumn2
            // 
            this.gridColumn2.Caption = "RFC";
            this.gridColumn2.FieldName = "RFCProveedor";
            this.gridColumn2.Name = "gridColumn2";
            this.gridColumn2.OptionsColumn.AllowEdit = false;
            this.gridColumn2.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "RFCProveedor", "{0}")});
            this.gridColumn2.Visible = true;
            this.gridColumn2.VisibleIndex = 0;
            this.gridColumn2.Width = 100;
            // 
            // gridColumn3
            // 
            this.gridColumn3.Caption = "Num. Proveedor";
            this.gridColumn3.FieldName = "NumProveedor";
            this.gridColumn3.Name = "gridColumn3";
            this.gridColumn3.OptionsColumn.AllowEdit = false;
            this.gridColumn3.Visible = true;
            this.gridColumn3.VisibleIndex = 1;
            this.gridColumn3.Width = 110;
            // 
            // gridColumn4
            // 
            this.gridColumn4.Caption = "Proveedor";
            this.gridColumn4.FieldName = "Proveedor";
            this.gridColumn4.Name = "gridColumn4";
            this.gridColumn4.OptionsColumn.AllowEdit = false;
            this.gridColumn4.Visible = true;
            this.gridColumn4.VisibleIndex = 2;
            this.gridColumn4.Width = 294;
            // 
            // gridColumn6
            // 
            this.gridColumn6.Caption = "MotivoExclusion";
            this.gridColumn6.FieldName = "MotivoExclusion";
            this.gridColumn6.Name = "gridColumn6";
            this.gridColumn6.OptionsColumn.AllowEdit = false;
            this.gridColumn6.Visible = true;
            this.gridColumn6.VisibleIndex = 3;
            this.gridColumn6.Width = 406;
            // 
            // gridColumn5
            // 
            this.gridColumn5.Caption = "Usuario";
            this.gridColumn5.FieldName = "Usuario";
            this.gridColumn5.Name = "gridColumn5";
            this.gridColumn5.Visible = true;
            this.gridColumn5.VisibleIndex = 4;
            // 
            // ribbonPageHerramientas
            // 
            this.ribbonPageHerramientas.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroupOpciones});
            this.ribbonPageHerramientas.Name = "ribbonPageHerramientas";
            this.ribbonPageHerramientas.Text = "Herramientas";
            // 
            // ribbonPageGroupOpciones
            // 
            this.ribbonPageGroupOpciones.ItemLinks.Add(this.barButtonItemAgregar);
            this.ribbonPageGroupOpciones.ItemLinks.Add(this.barButtonItemELiminar);
            this.ribbonPageGroupOpciones.ItemLinks.Add(this.barButtonItemImportar);
            this.ribbonPageGroupOpciones.ItemLinks.Add(this.Imp_Excel_barButtonItem);
            this.ribbonPageGroupOpciones.Name = "ribbonPageGroupOpciones";
            this.ribbonPageGroupOpciones.Text = "Opciones";
            // 
            // barButtonItemAgregar
            // 
            this.barButtonItemAgregar.Caption = "Agregar";
            this.barButtonItemAgregar.Id = 9;
            this.barButtonItemAgregar.ImageOptions.LargeImageIndex = 3;
            this.barButtonItemAgregar.Name = "barButtonItemAgregar";
            this.barButtonItemAgregar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.barButtonItemAgregar.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItemAgregar_ItemClick);
            // 
            // barButtonItemELiminar
            // 
            this.barButtonItemELiminar.Caption = "Eliminar";
            this.barButtonItemELiminar.Id = 11;
            this.barButtonItemELiminar.ImageOptions.LargeImageIndex = 4;
            this.barButtonItemELiminar.Name = "barButtonItemELiminar";
            this.barButtonItemELiminar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.barButtonItemELiminar.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItemELiminar_ItemClick);
            // 
            // barButtonItemImportar
            // 
            this.barButtonItemImportar.Caption = "Importar";
            this.barButtonItemImportar.Id = 10;
            this.barButtonItemImportar.ImageOptions.LargeImageIndex = 5;
            this.barButtonItemImportar.Name = "barButtonItemImportar";
            this.barButtonItemImportar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.barButtonItemImportar.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItemImportar_ItemClick);
            // 
            // imageCollection1
            // 
            this.imageCollection1.ImageSize = new System.Drawing.Size(32, 32);
            this.imageCollection1.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("imageCollection1.ImageStream")));
            this.imageCollection1.Images.SetKeyName(0, "addfile_32x32.png");
            this.imageCollection1.Images.SetKeyName(1, "deletelist_32x32.png");
            this.imageCollection1.InsertImage(global::AuditaNET.Properties.Resources._2, "_2", typeof(global::AuditaNET.Properties.Resources), 2);
            this.imageCollection1.Images.SetKeyName(2, "_2");
            this.imageCollection1.Images.SetKeyName(3, "User 4 Add.png");
            this.imageCollection1.Images.SetKeyName(4, "User 4 Delete.png");
            this.imageCollection1.Images.SetKeyName(5, "saveto_32x32.png");
            // 
            // splashScreenManager1
            // 
            this.splashScreenManager1.ClosingDelay = 500;
            // 
            // Imp_Excel_barButtonItem
            // 
            this.Imp_Excel_barButtonItem.Caption = "Importar de Excel";
            this.Imp_Excel_barButtonItem.Id = 12;
            this.Imp_Excel_barButtonItem.Name = "Imp_Excel_barButtonItem";
            this.Imp_Excel_barButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.Imp_Excel_barButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.Imp_Excel_barButtonItem_ItemClick);
            // 
            // xANP100036
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(727, 458);
            this.Name = "xANP100036";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Exclusion de Proveedores";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.Load += new System.EventHandler(this.xANP100036_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.imageCollection1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// Designer-created controls and components, built and configured in InitializeComponent.
        /// </summary>
        private DevExpress.XtraGrid.GridControl gridControl1;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn1;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn2;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn3;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn4;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn6;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn5;
        private DevExpress.XtraBars.BarButtonItem barButtonItemAgregar;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPageHerramientas;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroupOpciones;
        private DevExpress.XtraBars.BarButtonItem barButtonItemImportar;
        private DevExpress.Utils.ImageCollection imageCollection1;
        private DevExpress.XtraBars.BarButtonItem barButtonItemELiminar;
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
        private DevExpress.XtraBars.BarButtonItem Imp_Excel_barButtonItem;
        #endregion
    }
}
