/*
 * A ribbon form shows a DataTable of product rows in a grid with check-mark selection and imports
 * the checked rows when the Guardar button is clicked. The table constructor binds the data and
 * attaches the selection helper, and the three-argument constructor can check every row so that
 * Load either clicks Guardar itself or only sets an OK dialog result. The click handler picks one
 * of three import paths by the form's Text: two save each row through a business object, and one
 * collects rows into a dataset and writes them with a single Update. Failed rows are counted and
 * reported, and a general failure is shown and returns Abort.
 */
using System;
using System.Data;
using System.Windows.Forms;
using DevExpress.XtraBars;


namespace AuditaNET.Forms
{
    public class xANC190010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// Created only in setDataSource, so a form built with the parameterless constructor keeps
        /// this null, and the click handler checks for that before using it.
        /// </summary>
        LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection TempGridCheckMarkSelection;
        
        /// <summary>
        /// Holds the caller's import flag from the three-argument constructor.
        /// </summary>
        private bool autoImport { get; set; }
        /// <summary>
        /// Set only by the three-argument constructor, so Load acts automatically only for forms
        /// built that way.
        /// </summary>
        bool autoImportConstructor;

        private System.ComponentModel.IContainer components;
        private DevExpress.Utils.ImageCollection LargeimageCollection;
        private DevExpress.XtraBars.BarButtonItem GuardarbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage ToolsribbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup toolsribbonPageGroup;
        private DevExpress.XtraGrid.GridControl gridControl1;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn1;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn2;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn3;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn4;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn5;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn6;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn7;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn8;
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;

        //************************************************************************
        #region Constructor
        public xANC190010()
        {
        
            InitializeComponent();
        }

        public xANC190010(DataTable BookDatatable)
            : this()
        {
            setDataSource(BookDatatable);
        }

        public xANC190010(DataTable BookDatatable, bool import)
            : this(BookDatatable)
        {

            // The chained constructors have already run setDataSource, so the selection helper
            // exists when SelectAll checks every row for the automatic import.
            autoImportConstructor = true;
            autoImport = import;
            if (autoImport)
                TempGridCheckMarkSelection.SelectAll();
        }

        /// <summary>
        /// Each call rebinds the grid and replaces the selection helper the form keeps, so any
        /// later import reads selections from the new helper only.
        /// </summary>
        public void setDataSource(DataTable BookDataTable)
        {
            gridControl1.DataSource = BookDataTable;
            TempGridCheckMarkSelection = new LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection(gridView1);
        }

        /// <summary>
        /// Writes Productos.xml to the current working directory from the Recibo resource only when
        /// the file is missing, so an existing file is kept as it is; it is used only on the
        /// "Productos" path.
        /// </summary>
        private void verifyLayout()
        {
            string PathFileFinal = System.IO.Path.Combine(Environment.CurrentDirectory, "Productos.xml");
            System.Xml.XmlDocument xmlDoc = new System.Xml.XmlDocument();
            //checar que exista el archivo y si no crearlo
            if (System.IO.File.Exists(PathFileFinal) == false)
            {
                xmlDoc.LoadXml(Properties.Resources.Recibo);
                xmlDoc.Save(PathFileFinal);
            }
            // Restoring the layout can change which columns gridView1 shows and their order just
            // before that import runs.
            gridView1.RestoreLayoutFromXml(PathFileFinal);
        }



        #endregion
        //************************************************************************



        //************************************************************************
        #region Methods
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();

            base.Dispose(disposing);
        }

        /// <summary>
        /// Columns bind by FieldName, so the bound table needs these exact column names. The
        /// on-screen order follows VisibleIndex, not declaration order: Clave, RFCProveedor,
        /// RazonSocialProveedor, Medida, DescripcionLarga, Descripcion, ValorUnitario,
        /// CodigoProducto.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC190010));
            LargeimageCollection = new DevExpress.Utils.ImageCollection(components);
            ToolsribbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            toolsribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            GuardarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            gridControl1 = new DevExpress.XtraGrid.GridControl();
            gridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            gridColumn1 = new DevExpress.XtraGrid.Columns.GridColumn();
            gridColumn2 = new DevExpress.XtraGrid.Columns.GridColumn();
            gridColumn3 = new DevExpress.XtraGrid.Columns.GridColumn();
            gridColumn4 = new DevExpress.XtraGrid.Columns.GridColumn();
            gridColumn5 = new DevExpress.XtraGrid.Columns.GridColumn();
            gridColumn6 = new DevExpress.XtraGrid.Columns.GridColumn();
            gridColumn7 = new DevExpress.XtraGrid.Columns.GridColumn();
            gridColumn8 = new DevExpress.XtraGrid.Columns.GridColumn();
            splashScreenManager1 = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), true, true);
            ((System.ComponentModel.ISupportInitialize)(RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(ClientPanel)).BeginInit();
            ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(LargeimageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(gridControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(gridView1)).BeginInit();
            SuspendLayout();
            // 
            // RibbonControl
            // 
            RibbonControl.ExpandCollapseItem.Id = 0;
            RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            GuardarbarButtonItem});
            RibbonControl.LargeImages = LargeimageCollection;
            RibbonControl.MaxItemId = 10;
            RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            ToolsribbonPage});
            RibbonControl.Size = new System.Drawing.Size(780, 131);
            RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            ClientPanel.Controls.Add(gridControl1);
            ClientPanel.Location = new System.Drawing.Point(0, 131);
            ClientPanel.Size = new System.Drawing.Size(780, 417);
            // 
            // GeneralSmallImageCollection
            // 
            GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            // 
            // LargeimageCollection
            // 
            LargeimageCollection.ImageSize = new System.Drawing.Size(32, 32);
            LargeimageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("LargeimageCollection.ImageStream")));
            LargeimageCollection.Images.SetKeyName(0, "Save 2.png");
            // 
            // ToolsribbonPage
            // 
            ToolsribbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            toolsribbonPageGroup});
            ToolsribbonPage.Name = "ToolsribbonPage";
            ToolsribbonPage.Text = "Herramientas";
            // 
            // toolsribbonPageGroup
            // 
            toolsribbonPageGroup.ItemLinks.Add(GuardarbarButtonItem);
            toolsribbonPageGroup.Name = "toolsribbonPageGroup";
            toolsribbonPageGroup.Text = "Herramientas";
            // 
            // GuardarbarButtonItem
            // 
            GuardarbarButtonItem.Caption = "Guardar";
            GuardarbarButtonItem.Id = 9;
            GuardarbarButtonItem.LargeImageIndex = 0;
            GuardarbarButtonItem.Name = "GuardarbarButtonItem";
            GuardarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(GuardarbarButtonItem_ItemClick);
            // 
            // gridControl1
            // 
            gridControl1.Dock = DockStyle.Fill;
            gridControl1.Location = new System.Drawing.Point(0, 0);
            gridControl1.MainView = gridView1;
            gridControl1.MenuManager = RibbonControl;
            gridControl1.Name = "gridControl1";
            gridControl1.Size = new System.Drawing.Size(780, 417);
            gridControl1.TabIndex = 0;
            gridControl1.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            gridView1});
            // 
            // gridView1
            // 
            gridView1.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            gridColumn1,
            gridColumn2,
            gridColumn3,
            gridColumn4,
            gridColumn5,
            gridColumn6,
            gridColumn7,
            gridColumn8});
            gridView1.GridControl = gridControl1;
            gridView1.Name = "gridView1";
            // 
            // gridColumn1
            // 
            gridColumn1.Caption = "Clave";
            gridColumn1.FieldName = "Clave";
            gridColumn1.Name = "gridColumn1";
            gridColumn1.Visible = true;
            gridColumn1.VisibleIndex = 0;
            // 
            // gridColumn2
            // 
            gridColumn2.Caption = "Medida";
            gridColumn2.FieldName = "Medida";
            gridColumn2.Name = "gridColumn2";
            gridColumn2.Visible = true;
            gridColumn2.VisibleIndex = 3;
            // 
            // gridColumn3
            // 
            gridColumn3.Caption = "DescripcionLarga";
            gridColumn3.FieldName = "DescripcionLarga";
            gridColumn3.Name = "gridColumn3";
            gridColumn3.Visible = true;
            gridColumn3.VisibleIndex = 4;
            // 
            // gridColumn4
            // 
            gridColumn4.Caption = "Descripcion";
            gridColumn4.FieldName = "Descripcion";
            gridColumn4.Name = "gridColumn4";
            gridColumn4.Visible = true;
            gridColumn4.VisibleIndex = 5;
            // 
            // gridColumn5
            // 
            gridColumn5.Caption = "ValorUnitario";
            gridColumn5.DisplayFormat.FormatString = "c2";
            gridColumn5.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            gridColumn5.FieldName = "ValorUnitario";
            gridColumn5.Name = "gridColumn5";
            gridColumn5.Visible = true;
            gridColumn5.VisibleIndex = 6;
            // 
            // gridColumn6
            // 
            gridColumn6.Caption = "CodigoProducto";
            gridColumn6.FieldName = "CodigoProducto";
            gridColumn6.Name = "gridColumn6";
            gridColumn6.Visible = true;
            gridColumn6.VisibleIndex = 7;
            // 
            // gridColumn7
            // 
            gridColumn7.Caption = "RFCProveedor";
            gridColumn7.FieldName = "RFCProveedor";
            gridColumn7.Name = "gridColumn7";
            gridColumn7.Visible = true;
            gridColumn7.VisibleIndex = 1;
            // 
            // gridColumn8
            // 
            gridColumn8.Caption = "RazonSocialProveedor";
            gridColumn8.FieldName = "RazonSocialProveedor";
            gridColumn8.Name = "gridColumn8";
            gridColumn8.Visible = true;
            gridColumn8.VisibleIndex = 2;
            // 
            // xANC190010
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(780, 579);
            Name = "xANC190010";
            Text = "xANC190010";
            Load += new System.EventHandler(xANC190010_Load);
            ((System.ComponentModel.ISupportInitialize)(RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(ClientPanel)).EndInit();
            ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(LargeimageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(gridControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(gridView1)).EndInit();
            ResumeLayout(false);
        }

        //************************************************************************
        #endregion
        //************************************************************************



        //************************************************************************
        #region Events
        private void xANC190010_Load(object sender, EventArgs e)
        {
            // bEnableEvents comes from the base form. Clearing it while Load runs blocks re-entry,
            // and it is restored at the end.
            if (bEnableEvents)
            {
                bEnableEvents = false;

                
                FormNameBarStaticItem.Caption = Name;

                if (autoImport)
                {
                    // The import sets DialogResult itself when it finishes.
                    if (autoImportConstructor)
                        GuardarbarButtonItem.PerformClick();
                        
                }
                else
                {
                    // With import set to false, the form returns OK without importing. If it was
                    // shown with ShowDialog, setting DialogResult closes it.
                    if (autoImportConstructor)
                        DialogResult = System.Windows.Forms.DialogResult.OK;
                }

                bEnableEvents = true;
            }
        }

        private void GuardarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // filasFallidas counts rows whose own try block threw, and errorGeneral keeps a
            // failure outside that per-row handling. Only errorGeneral decides the final
            // DialogResult.
            int filasFallidas = 0;
            Exception errorGeneral = null;
            try
            {
                // Disabled so the button cannot be clicked again and the grid cannot be edited
                // while Application.DoEvents pumps messages during the loop.
                GuardarbarButtonItem.Enabled = false;
                gridControl1.Enabled = false;

                // With no helper or no checked rows, nothing is imported and the dialog still ends
                // with OK.
                if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                {

                    // The path is chosen by an exact, case-sensitive match on Text. Any other
                    // text, including the default "xANC190010", takes the last branch.
                    if (this.Text.Equals("Productos"))
                    {

                        verifyLayout();
                        // One business object is created and reused for every row.
                        var BAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductBAL();

                        if (splashScreenManager1.IsSplashFormVisible == false)
                            splashScreenManager1.ShowWaitForm();

                        splashScreenManager1.SetWaitFormCaption("Importando productos.");


                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            // A failing row is counted and reported after the import; the count
                            // shown on the wait form still moves on.
                            try
                            {
                                // The wait form shows the current position, for example "3 de 10"
                                // for the third of ten checked rows.
                                splashScreenManager1.SetWaitFormDescription((i + 1) + " de " + TempGridCheckMarkSelection.SelectedCount);
                                Application.DoEvents();
                                var Entidad = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo();
                                // The cast holds when the grid is bound to a DataTable, whose rows
                                // the view exposes as DataRowView.
                                var DataRw = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row;

                                // ToString on DBNull gives an empty string, so a null text field
                                // is saved as empty instead of failing.
                                Entidad.Code = DataRw["Clave"].ToString();
                                Entidad.MeasureUnit = DataRw["Medida"].ToString();
                                Entidad.Name = DataRw["Descripcion"].ToString();
                                // Convert.ToDecimal throws on DBNull or non-numeric text. That row
                                // is then counted as failed and not saved.
                                Entidad.Price = Convert.ToDecimal((DataRw["ValorUnitario"]));

                                // Only code, unit, name and price reach this save. The long
                                // description, product code and supplier columns are not passed.
                                BAL.Save(Entidad);
                            }
                            catch (Exception ex)
                            {
                                filasFallidas++;
                            }
                        }


                    }
                    else if (this.Text.Equals("Productos Proveedores"))
                    {
                        if (splashScreenManager1.IsSplashFormVisible == false)
                            splashScreenManager1.ShowWaitForm();

                        splashScreenManager1.SetWaitFormCaption("Importando productos de proveedores.");

                        var BAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductSupplier();


                        // The condition "1 > 2" matches no rows, so HeaderTable starts empty and
                        // holds only the rows added below.
                        var BookDataSet = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProductSupplier", "1 > 2", null, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);

                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            try
                            {
                                splashScreenManager1.SetWaitFormDescription((i + 1) + " de " + TempGridCheckMarkSelection.SelectedCount);
                                Application.DoEvents();
                                var Entidad = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo();
                                var DataRw = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row;



                                // Raw values are copied as they are, so DBNull passes through and
                                // type checks happen in the table's columns. A rejected value
                                // throws before Rows.Add, which keeps that row out of the batch.
                                var Row = BookDataSet.HeaderTable.NewRow();


                                Row["Clave"] = DataRw["Clave"];
                                Row["Medida"] = DataRw["Medida"];
                                Row["Descripcion"] = DataRw["Descripcion"];
                                Row["ValorUnitario"] = DataRw["ValorUnitario"];

                                Row["RFCProveedor"] = DataRw["RFCProveedor"];
                                Row["RazonSocialProveedor"] = DataRw["RazonSocialProveedor"];


                                BookDataSet.HeaderTable.Rows.Add(Row);

                            }
                            catch (Exception ex)
                            {
                                filasFallidas++;
                            }
                        }


                        try
                        {
                            // A single Update writes every added row. If it fails, errorGeneral
                            // makes the dialog return Abort, and the general error message
                            // replaces the failed-row count.
                            BookDataSet.Update();
                        }
                        catch (Exception ex)
                        {
                            errorGeneral = ex;
                        }
                    }
                    else
                    {
                        if (splashScreenManager1.IsSplashFormVisible == false)
                            splashScreenManager1.ShowWaitForm();

                        splashScreenManager1.SetWaitFormCaption("Importando productos de trabajadores.");

                        // Unlike the "Productos" path, this save also passes the long description,
                        // the supplier RFC, and CodigoProducto as BarCode.
                        var BAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductTrabajadorBAL();

                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            try
                            {
                                splashScreenManager1.SetWaitFormDescription((i + 1) + " de " + TempGridCheckMarkSelection.SelectedCount);
                                Application.DoEvents();
                                var Entidad = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo();
                                var DataRw = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row;

                                Entidad.Code = DataRw["Clave"].ToString();
                                Entidad.MeasureUnit = DataRw["Medida"].ToString();
                                Entidad.Name = DataRw["Descripcion"].ToString();
                                Entidad.Description = DataRw["DescripcionLarga"].ToString();
                                Entidad.Price = Convert.ToDecimal((DataRw["ValorUnitario"]));

                                Entidad.RFCProveedor = DataRw["RFCProveedor"].ToString();
                                Entidad.BarCode = DataRw["CodigoProducto"].ToString();

                                BAL.Save(Entidad);
                            }
                            catch (Exception ex)
                            {
                                filasFallidas++;
                            }

                        }
                    }
                }



            }
            catch (Exception ex)
            {
                // Catches failures outside the per-row blocks, such as a layout file that cannot
                // be written or read.
                errorGeneral = ex;
            }

            // Runs after the try on every outcome, so the wait form is closed and both controls
            // are enabled again.
            if (splashScreenManager1.IsSplashFormVisible)
                splashScreenManager1.CloseWaitForm();

            GuardarbarButtonItem.Enabled = true;
            gridControl1.Enabled = true;

            // A general error takes precedence, and the failed-row warning appears only when there
            // is none.
            if (errorGeneral != null)
                MessageBox.Show("No se pudo completar la importación: " + errorGeneral.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
            else if (filasFallidas > 0)
                MessageBox.Show(filasFallidas + " producto(s) no se pudieron importar.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);

            // The dialog returns OK when nothing was selected or only some rows failed; a general
            // failure returns Abort.
            DialogResult = errorGeneral == null ? System.Windows.Forms.DialogResult.OK : System.Windows.Forms.DialogResult.Abort;

        }




        //************************************************************************
        #endregion
        //************************************************************************
    }
}
