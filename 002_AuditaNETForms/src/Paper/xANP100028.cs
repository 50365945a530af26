/*
 * Shows a pivot report of a caller-supplied table, with months across the columns and supplier
 * number and name down the rows. For each cell it counts payment documents and totals the MN
 * amount, and from there it opens detail views in a second form. The caller sets DtPrin, DtAux,
 * ClaveFiltro and SP before the form loads. Load closes the caller's wait form and binds DtPrin to
 * the pivot. The ribbon button and a cell double-click both filter DtAux into the dt field and
 * show xANP100029 modally with its grid grouped. The inherited bEnableEvents flag is a re-entry
 * guard: each handler acts only while it is true, clears it during the work and sets it back when
 * done or in the catch.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;

using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms;
using static LORVAVEX.EVRERA.GLOBAL;
using DevExpress.XtraBars;
using LORVAVEX.MINETRA.WinForms.Common.Classes;

namespace AuditaNET.Forms.Paper
{
    /// <summary>
    ///  Reporte De Complemento A Vendor De Registro Del Proveedor
    /// </summary>
    public class xANP100028 : eBookGeneralRibbonForm
    {
        //// VARIABLES PROTEGIDAS
        //=========================================

        #region -- VARIABLES PROTEGIDAS --

        //**
        //** DEVEXPRESS CONTROLS **************************************************
        //**
        private System.ComponentModel.IContainer components;
        private DevExpress.XtraBars.BarButtonItem barButtonItemExportar;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPageHerramientas;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroupOpciones;
        internal DevExpress.Utils.ImageCollection LargeImageCollection;
        /// <summary>
        /// Bound to DtPrin on Load; its fields are defined in InitializeComponent, and
        /// double-clicks on it drive the per-supplier detail.
        /// </summary>
        private DevExpress.XtraPivotGrid.PivotGridControl ResultpivotGridControl;
        private DevExpress.XtraPivotGrid.PivotGridField MespivotGridField;
        private DevExpress.XtraPivotGrid.PivotGridField ProveedorpivotGridField;
        private DevExpress.XtraPivotGrid.PivotGridField DoctopivotGridField;
        private DevExpress.XtraPivotGrid.PivotGridField SumaMontopivotGridField;
        private DevExpress.XtraBars.BarButtonItem TodosbarButtonItem;
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
        private System.Windows.Forms.ToolTip toolTip1;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraPivotGrid.PivotGridField NumProveedorpivotGridField;

        //**
        //** DATA OBJECTS *********************************************************
        //**
        private DataTable dt;

        #endregion -- VARIABLES PROTEGIDAS --

        //// METODOS PUBLICOS
        //=========================================

        #region -- METODOS PUBLICOS --

        //**
        //** CONSTRUCTOR **********************************************************
        //**
        public xANP100028()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Bound to the pivot on Load, so it needs the columns the pivot fields name: Mes,
        /// NumeroProveedor, Nombre, DoctodePago39 and MontoMN.
        /// </summary>
        public DataTable DtPrin { get; set; }

        /// <summary>
        /// Detail source for both handlers; it must have Definicion and Nombre columns, because
        /// both filter strings use them.
        /// </summary>
        public DataTable DtAux { get; set; }

        /// <summary>
        /// Used both in the window title and as the Definicion value that selects detail rows from
        /// DtAux.
        /// </summary>
        public string ClaveFiltro { get; set; }

        /// <summary>
        /// Dereferenced in Load without a null check, so it must be set before the form is shown.
        /// </summary>
        public DevExpress.XtraSplashScreen.SplashScreenManager SP { get; set; }

        #endregion -- METODOS PUBLICOS

        //// CONTROLES: EVENTOS
        //=========================================

        #region -- EVENTOS DE CONTROLES --

        private void xANP100028_Load(object sender, EventArgs e)
        {
            // With ClaveFiltro "Pagos", the caption reads " Detalles De Pagos Por Proveedores ("
            // plus the project name plus ")", leading space included.
            Text = " Detalles De " + ClaveFiltro + " Por Proveedores (" + CONFIG.ProjectName + ")";
            

            // Closes the caller's wait form if it is still up, so it does not stay over this
            // report.
            if (SP.IsSplashFormVisible)
            {
                SP.CloseWaitForm();
                Cursor = Cursors.Default;
            }

            bEnableEvents = true;
            Cursor = Cursors.Default;
            FormNameBarStaticItem.Caption = Name;

            // Binding happens last, after the title and flags are set, so the pivot builds its
            // layout from DtPrin only when the form is ready.
            ResultpivotGridControl.DataSource = DtPrin;
        }

        private void TodosbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // The focused cell is read first, before the wait form is shown.
            DevExpress.XtraPivotGrid.PivotCellEventArgs pivotCellEventArgs = ResultpivotGridControl.Cells.GetFocusedCellInfo();
            string strNombreEquipo = string.Empty;

            DataRow[] dtrTemporal;

            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;

                    // Shows the wait form only when it is not already visible; DoEvents lets it
                    // paint before the row copy blocks the UI thread.
                    if (!splashScreenManager1.IsSplashFormVisible)
                    {
                        Cursor = Cursors.WaitCursor;
                        splashScreenManager1.ShowWaitForm();
                        splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                        Application.DoEvents();
                    }

                    ResultpivotGridControl.GetFieldValue(pivotCellEventArgs.RowField, pivotCellEventArgs.RowIndex);

                    // Takes every DtAux row whose Definicion equals ClaveFiltro, across all
                    // suppliers.
                    dtrTemporal = DtAux.Select(string.Format("Definicion='{0}'", ClaveFiltro));
                    xANP100029 Form = new xANP100029();
                    // Clone copies only the schema, so the ImportRow calls below land in a table
                    // with matching columns and no rows yet.
                    dt = DtAux.Clone();

                    int i = 0;

                    foreach (DataRow row in dtrTemporal)
                    {
                        i = i + 1;

                        splashScreenManager1.SetWaitFormCaption(string.Format("R. Detallado de {0} de Todos los Proveedor...", strNombreEquipo));
                        // Progress text; with 10 selected rows, the third pass shows "Verificando
                        // 3 de 10".
                        splashScreenManager1.SetWaitFormDescription("Verificando " + i.ToString() + " de " + dtrTemporal.Length.ToString());

                        dt.ImportRow(row);

                    }

                    // Hands this form's wait form to the detail form through SP, the same way this
                    // form receives its own.
                    Form.SP = splashScreenManager1;
                    Form.ClaveFiltro = strNombreEquipo;
                    Form.ClaveFiltro = ClaveFiltro + " De Todos Proveedores";

                    Form.DtPrin = dt;

                    // Columns are looked up by field name in the detail form's grid view.
                    DevExpress.XtraGrid.Columns.GridColumn clmMes = Form.gridViewDetalles.Columns["Mes"];
                    DevExpress.XtraGrid.Columns.GridColumn clmProovedor = Form.gridViewDetalles.Columns["Nombre"];
                    DevExpress.XtraGrid.Columns.GridColumn clmPago39 = Form.gridViewDetalles.Columns["DoctodePago39"];

                    // ClearGrouping drops any existing grouping, and BeginSort/EndSort apply the
                    // new indexes in one re-sort. The order nests months inside each supplier and
                    // payment documents inside each month.
                    Form.gridViewDetalles.BeginSort();
                    Form.gridViewDetalles.ClearGrouping();
                    clmProovedor.GroupIndex = 0;
                    clmMes.GroupIndex = 1;
                    clmPago39.GroupIndex = 2;
                    Form.gridViewDetalles.EndSort();
                    Form.gridViewDetalles.ExpandAllGroups();

                    // ShowDialog blocks until the detail form closes; a dialog is not disposed on
                    // close, so Dispose follows.
                    Form.ShowDialog();
                    Form.Dispose();

                    // Closes the wait form if it is still visible after the dialog returns, then
                    // re-enables the handlers.
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                        Cursor = Cursors.Default;
                    }

                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
            catch (Exception ex)
            {
                // Any exception restores the wait form, guard flag and cursor before showing the
                // full exception text, so the form stays usable.
                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                    Cursor = Cursors.Default;
                }

                bEnableEvents = true;
                Cursor = Cursors.Default;

                MessageBox.Show(ex.ToString(), "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void barButtonItemExportar_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                // Export runs in try/finally, so bEnableEvents and the cursor are restored even
                // when CLS_Excel throws.
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;

                try
                {
                    CLS_Excel.ExportAndOpenExcelFile(ResultpivotGridControl);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }

        private void ResultpivotGridControl_CellDoubleClick(object sender, DevExpress.XtraPivotGrid.PivotCellEventArgs e)
        {
            // Uses the focused cell rather than the event arguments to decide which row was hit.
            DevExpress.XtraPivotGrid.PivotCellEventArgs pivotCellEventArgs = ResultpivotGridControl.Cells.GetFocusedCellInfo();

            // Without a row field there is no supplier value to filter by, so nothing happens.
            if (pivotCellEventArgs.RowField == null)
                return;

            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;

                    if (!splashScreenManager1.IsSplashFormVisible)
                    {
                        Cursor = Cursors.WaitCursor;
                        splashScreenManager1.ShowWaitForm();
                        splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                        Application.DoEvents();
                    }

                    // The focused row's value for its row field; below it is matched against the
                    // Nombre column.
                    object Value = ResultpivotGridControl.GetFieldValue(pivotCellEventArgs.RowField, pivotCellEventArgs.RowIndex);
                    
                    // Doubling apostrophes keeps the value a single quoted literal in the filter:
                    // a'b becomes a''b.
                    DataRow[] dtrTemporal = DtAux.Select(string.Format("Definicion='{0}' and Nombre='{1}'", ClaveFiltro, Value.ToString().Replace("'", "''")));
                    xANP100029 Form = new xANP100029();
                    dt = DtAux.Clone();


                    // CopyToDataTable builds a new table with DtAux's schema from the selected
                    // rows. An empty selection throws InvalidOperationException, which the catch
                    // below shows.
                    dt = dtrTemporal.CopyToDataTable();

                    Form.SP = splashScreenManager1;
                    Form.ClaveFiltro = ClaveFiltro + " Del Proveedor: " + Value.ToString();
                    Form.DtPrin = dt;

                    DevExpress.XtraGrid.Columns.GridColumn clmMes = Form.gridViewDetalles.Columns["Mes"];
                    DevExpress.XtraGrid.Columns.GridColumn clmPago39 = Form.gridViewDetalles.Columns["DoctodePago39"];

                    Form.gridViewDetalles.BeginSort();
                    Form.gridViewDetalles.ClearGrouping();
                    // All rows here belong to one supplier, so grouping is only by month and then
                    // by payment document.
                    clmMes.GroupIndex = 0;
                    clmPago39.GroupIndex = 1;
                    Form.gridViewDetalles.EndSort();
                    Form.gridViewDetalles.ExpandAllGroups();

                    Form.ShowDialog();
                    Form.Dispose();

                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                        Cursor = Cursors.Default;
                    }

                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
            catch (Exception ex)
            {
                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                    Cursor = Cursors.Default;
                }

                bEnableEvents = true;
                Cursor = Cursors.Default;

                MessageBox.Show(ex.ToString(), "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        #endregion -- EVENTOS DE CONTROLES --

        /// <summary>
        /// The components container owns LargeImageCollection and toolTip1, so disposing it
        /// releases them with the form.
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
        /// Builds the ribbon, pivot and layout, and subscribes the ItemClick, CellDoubleClick and
        /// Load handlers. In the pivot, Mes is in the column area and NumeroProveedor then Nombre
        /// are in the row area. DoctodePago39 uses a Count summary, MontoMN is shown as currency,
        /// and the wait form is WaitForm1 with a 500 ms closing delay.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            DevExpress.Utils.SuperToolTip superToolTip4 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem7 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem7 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem4 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem8 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip11 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem9 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem8 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem8 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem10 = new DevExpress.Utils.ToolTipTitleItem();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANP100028));
            this.ribbonPageHerramientas = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroupOpciones = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.barButtonItemExportar = new DevExpress.XtraBars.BarButtonItem();
            this.TodosbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.LargeImageCollection = new DevExpress.Utils.ImageCollection(this.components);
            this.ResultpivotGridControl = new DevExpress.XtraPivotGrid.PivotGridControl();
            this.MespivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.NumProveedorpivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.ProveedorpivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.DoctopivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.SumaMontopivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.splashScreenManager1 = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), true, true);
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ResultpivotGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.barButtonItemExportar,
            this.TodosbarButtonItem});
            this.RibbonControl.LargeImages = this.LargeImageCollection;
            this.RibbonControl.MaxItemId = 11;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPageHerramientas});
            this.RibbonControl.Size = new System.Drawing.Size(968, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(968, 463);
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
            // ribbonPageHerramientas
            // 
            this.ribbonPageHerramientas.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroupOpciones});
            this.ribbonPageHerramientas.Name = "ribbonPageHerramientas";
            this.ribbonPageHerramientas.Text = "Herramientas";
            // 
            // ribbonPageGroupOpciones
            // 
            this.ribbonPageGroupOpciones.ItemLinks.Add(this.barButtonItemExportar);
            this.ribbonPageGroupOpciones.ItemLinks.Add(this.TodosbarButtonItem);
            this.ribbonPageGroupOpciones.Name = "ribbonPageGroupOpciones";
            this.ribbonPageGroupOpciones.Text = "Opciones";
            // 
            // barButtonItemExportar
            // 
            this.barButtonItemExportar.Caption = "Exportar a Excel";
            this.barButtonItemExportar.Id = 9;
            this.barButtonItemExportar.ImageOptions.LargeImageIndex = 1;
            this.barButtonItemExportar.Name = "barButtonItemExportar";
            this.barButtonItemExportar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            toolTipTitleItem7.Text = "Exportar a Excel";
            toolTipItem7.LeftIndent = 6;
            toolTipItem7.Text = "Exportar la vista actual a una hoja de excel";
            toolTipTitleItem8.LeftIndent = 6;
            toolTipTitleItem8.Text = "Bluepeak Systems";
            superToolTip4.Items.Add(toolTipTitleItem7);
            superToolTip4.Items.Add(toolTipItem7);
            superToolTip4.Items.Add(toolTipSeparatorItem4);
            superToolTip4.Items.Add(toolTipTitleItem8);
            this.barButtonItemExportar.SuperTip = superToolTip4;
            this.barButtonItemExportar.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItemExportar_ItemClick);
            // 
            // TodosbarButtonItem
            // 
            this.TodosbarButtonItem.Caption = "Ver Todas los Proveedores";
            this.TodosbarButtonItem.Id = 10;
            this.TodosbarButtonItem.ImageOptions.LargeImageIndex = 0;
            this.TodosbarButtonItem.Name = "TodosbarButtonItem";
            this.TodosbarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            toolTipTitleItem9.Text = "Ver Todas las Empresas";
            toolTipItem8.LeftIndent = 6;
            toolTipItem8.Text = "Genera un reporte de todos los proveedores y sus complementos de Pagos AP";
            toolTipTitleItem10.LeftIndent = 6;
            toolTipTitleItem10.Text = "Bluepeak Systems";
            superToolTip11.Items.Add(toolTipTitleItem9);
            superToolTip11.Items.Add(toolTipItem8);
            superToolTip11.Items.Add(toolTipSeparatorItem8);
            superToolTip11.Items.Add(toolTipTitleItem10);
            this.TodosbarButtonItem.SuperTip = superToolTip11;
            this.TodosbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.TodosbarButtonItem_ItemClick);
            // 
            // LargeImageCollection
            // 
            this.LargeImageCollection.ImageSize = new System.Drawing.Size(32, 32);
            this.LargeImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("LargeImageCollection.ImageStream")));
            this.LargeImageCollection.Images.SetKeyName(0, "Reports-icon.png");
            this.LargeImageCollection.Images.SetKeyName(1, "excel.png");
            this.LargeImageCollection.Images.SetKeyName(2, "PDF.png");
            this.LargeImageCollection.Images.SetKeyName(3, "Notificar.png");
            // 
            // ResultpivotGridControl
            // 
            this.ResultpivotGridControl.Fields.AddRange(new DevExpress.XtraPivotGrid.PivotGridField[] {
            this.MespivotGridField,
            this.NumProveedorpivotGridField,
            this.ProveedorpivotGridField,
            this.DoctopivotGridField,
            this.SumaMontopivotGridField});
            this.ResultpivotGridControl.Location = new System.Drawing.Point(2, 2);
            this.ResultpivotGridControl.Name = "ResultpivotGridControl";
            this.ResultpivotGridControl.OptionsView.ShowColumnTotals = false;
            this.ResultpivotGridControl.Size = new System.Drawing.Size(964, 441);
            this.ResultpivotGridControl.TabIndex = 13;
            this.toolTip1.SetToolTip(this.ResultpivotGridControl, "Haga doble click sobre la linea a la derecha del proveedor que desea visualizar.");
            this.ResultpivotGridControl.CellDoubleClick += new DevExpress.XtraPivotGrid.PivotCellEventHandler(this.ResultpivotGridControl_CellDoubleClick);
            // 
            // MespivotGridField
            // 
            this.MespivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.ColumnArea;
            this.MespivotGridField.AreaIndex = 0;
            this.MespivotGridField.Caption = "Mes";
            this.MespivotGridField.FieldName = "Mes";
            this.MespivotGridField.Name = "MespivotGridField";
            this.MespivotGridField.Options.AllowEdit = false;
            this.MespivotGridField.Options.ReadOnly = true;
            // 
            // NumProveedorpivotGridField
            // 
            this.NumProveedorpivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.NumProveedorpivotGridField.AreaIndex = 0;
            this.NumProveedorpivotGridField.FieldName = "NumeroProveedor";
            this.NumProveedorpivotGridField.Name = "NumProveedorpivotGridField";
            this.NumProveedorpivotGridField.Options.AllowEdit = false;
            this.NumProveedorpivotGridField.SortOrder = DevExpress.XtraPivotGrid.PivotSortOrder.Descending;
            // 
            // ProveedorpivotGridField
            // 
            this.ProveedorpivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.ProveedorpivotGridField.AreaIndex = 1;
            this.ProveedorpivotGridField.Caption = "Proveedor";
            this.ProveedorpivotGridField.FieldName = "Nombre";
            this.ProveedorpivotGridField.Name = "ProveedorpivotGridField";
            this.ProveedorpivotGridField.Options.AllowEdit = false;
            this.ProveedorpivotGridField.Options.ReadOnly = true;
            this.ProveedorpivotGridField.SortOrder = DevExpress.XtraPivotGrid.PivotSortOrder.Descending;
            this.ProveedorpivotGridField.Width = 200;
            // 
            // DoctopivotGridField
            // 
            this.DoctopivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.DoctopivotGridField.AreaIndex = 0;
            this.DoctopivotGridField.Caption = "Cuenta de Docto de Pago(39)";
            this.DoctopivotGridField.CellFormat.FormatString = "{0:N0}";
            this.DoctopivotGridField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.DoctopivotGridField.FieldName = "DoctodePago39";
            this.DoctopivotGridField.Name = "DoctopivotGridField";
            this.DoctopivotGridField.Options.AllowEdit = false;
            this.DoctopivotGridField.Options.ReadOnly = true;
            this.DoctopivotGridField.SortOrder = DevExpress.XtraPivotGrid.PivotSortOrder.Descending;
            this.DoctopivotGridField.SummaryType = DevExpress.Data.PivotGrid.PivotSummaryType.Count;
            this.DoctopivotGridField.Width = 164;
            // 
            // SumaMontopivotGridField
            // 
            this.SumaMontopivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.SumaMontopivotGridField.AreaIndex = 1;
            this.SumaMontopivotGridField.Caption = "Suma de Monto MN";
            this.SumaMontopivotGridField.CellFormat.FormatString = "{0:c2}";
            this.SumaMontopivotGridField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.SumaMontopivotGridField.FieldName = "MontoMN";
            this.SumaMontopivotGridField.Name = "SumaMontopivotGridField";
            this.SumaMontopivotGridField.Options.AllowEdit = false;
            this.SumaMontopivotGridField.Options.ReadOnly = true;
            this.SumaMontopivotGridField.SortOrder = DevExpress.XtraPivotGrid.PivotSortOrder.Descending;
            this.SumaMontopivotGridField.Width = 126;
            // 
            // splashScreenManager1
            // 
            this.splashScreenManager1.ClosingDelay = 500;
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.labelControl1);
            this.layoutControl1.Controls.Add(this.ResultpivotGridControl);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(968, 463);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // labelControl1
            // 
            this.labelControl1.Appearance.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelControl1.Appearance.Options.UseFont = true;
            this.labelControl1.Location = new System.Drawing.Point(2, 447);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(477, 14);
            this.labelControl1.StyleController = this.layoutControl1;
            this.labelControl1.TabIndex = 14;
            this.labelControl1.Text = "Haga doble click sobre la linea a la derecha del proveedor que desea visualizar.";
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1,
            this.layoutControlItem2});
            this.layoutControlGroup1.Name = "layoutControlGroup1";
            this.layoutControlGroup1.Padding = new DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0);
            this.layoutControlGroup1.Size = new System.Drawing.Size(968, 463);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.ResultpivotGridControl;
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(968, 445);
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.labelControl1;
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 445);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(968, 18);
            this.layoutControlItem2.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem2.TextVisible = false;
            // 
            // xANP100028
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(968, 624);
            this.Name = "xANP100028";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Detalles por Empresa";
            this.Load += new System.EventHandler(this.xANP100028_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ResultpivotGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}
