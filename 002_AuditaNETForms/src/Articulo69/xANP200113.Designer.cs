namespace AuditaNET.Forms.Articulo69
{
    partial class xANP200113
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            DevExpress.XtraGrid.GridLevelNode gridLevelNode1 = new DevExpress.XtraGrid.GridLevelNode();
            DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem1 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip2 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem3 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem2 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem2 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem4 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip3 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem5 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem3 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem3 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem6 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip4 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem7 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem4 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem4 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem8 = new DevExpress.Utils.ToolTipTitleItem();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANP200113));
            this.gridViewSucursal = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.gridColumnID_EMpresa1 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumnID_Sucursal = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumnSucursal = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumnProyecto = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Division = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridControl1 = new DevExpress.XtraGrid.GridControl();
            this.gridViewEmpresas = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.gridColumnID_Empresa = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumnEmpresa = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ribbonPageHerramientas = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroupHerramientas = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.barButtonItemGuardar = new DevExpress.XtraBars.BarButtonItem();
            this.barSubItemAgregar = new DevExpress.XtraBars.BarSubItem();
            this.barButtonItemEmpresas = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonItemAgregarSucursal = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonItemModificar = new DevExpress.XtraBars.BarSubItem();
            this.barButtonItemModificarEmpresa = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonItemModificarSucursal = new DevExpress.XtraBars.BarButtonItem();
            this.barSubItemEliminar = new DevExpress.XtraBars.BarSubItem();
            this.barButtonItemEliminarEmpresa = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonItemEliminarSucursal = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonItemAgregar = new DevExpress.XtraBars.BarButtonItem();
            this.popupMenu1 = new DevExpress.XtraBars.PopupMenu(this.components);
            this.LaregImageCollection = new DevExpress.Utils.ImageCollection(this.components);
            this.barSubItem1 = new DevExpress.XtraBars.BarSubItem();
            this.splashScreenManager1 = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), true, true);
            this.barStaticItemProyecto = new DevExpress.XtraBars.BarStaticItem();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridViewSucursal)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridViewEmpresas)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.popupMenu1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LaregImageCollection)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.barButtonItemAgregar,
            this.barSubItem1,
            this.barSubItemAgregar,
            this.barButtonItemEmpresas,
            this.barButtonItemAgregarSucursal,
            this.barButtonItemGuardar,
            this.barButtonItemModificar,
            this.barButtonItemModificarEmpresa,
            this.barButtonItemModificarSucursal,
            this.barSubItemEliminar,
            this.barButtonItemEliminarEmpresa,
            this.barButtonItemEliminarSucursal,
            this.barStaticItemProyecto});
            this.RibbonControl.LargeImages = this.LaregImageCollection;
            this.RibbonControl.MaxItemId = 25;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPageHerramientas});
            this.RibbonControl.Size = new System.Drawing.Size(846, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.gridControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(846, 421);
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
            // gridViewSucursal
            // 
            this.gridViewSucursal.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.gridColumnID_EMpresa1,
            this.gridColumnID_Sucursal,
            this.gridColumnSucursal,
            this.gridColumnProyecto,
            this.Division});
            this.gridViewSucursal.GridControl = this.gridControl1;
            this.gridViewSucursal.Name = "gridViewSucursal";
            this.gridViewSucursal.OptionsView.ColumnAutoWidth = false;
            this.gridViewSucursal.RowClick += new DevExpress.XtraGrid.Views.Grid.RowClickEventHandler(this.gridViewSucursal_RowClick);
            this.gridViewSucursal.SelectionChanged += new DevExpress.Data.SelectionChangedEventHandler(this.gridViewSucursal_SelectionChanged);
            this.gridViewSucursal.FocusedRowChanged += new DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventHandler(this.gridViewSucursal_FocusedRowChanged);
            this.gridViewSucursal.FocusedRowObjectChanged += new DevExpress.XtraGrid.Views.Base.FocusedRowObjectChangedEventHandler(this.gridViewSucursal_FocusedRowObjectChanged);
            this.gridViewSucursal.Click += new System.EventHandler(this.gridViewSucursal_Click);
            // 
            // gridColumnID_EMpresa1
            // 
            this.gridColumnID_EMpresa1.Caption = "ID";
            this.gridColumnID_EMpresa1.FieldName = "ID_Empresa";
            this.gridColumnID_EMpresa1.Name = "gridColumnID_EMpresa1";
            // 
            // gridColumnID_Sucursal
            // 
            this.gridColumnID_Sucursal.Caption = "ID";
            this.gridColumnID_Sucursal.FieldName = "ID_Sucursal";
            this.gridColumnID_Sucursal.Name = "gridColumnID_Sucursal";
            this.gridColumnID_Sucursal.OptionsColumn.AllowEdit = false;
            this.gridColumnID_Sucursal.Visible = true;
            this.gridColumnID_Sucursal.VisibleIndex = 0;
            this.gridColumnID_Sucursal.Width = 63;
            // 
            // gridColumnSucursal
            // 
            this.gridColumnSucursal.Caption = "Sucursal";
            this.gridColumnSucursal.FieldName = "Sucursal";
            this.gridColumnSucursal.Name = "gridColumnSucursal";
            this.gridColumnSucursal.OptionsColumn.AllowEdit = false;
            this.gridColumnSucursal.Visible = true;
            this.gridColumnSucursal.VisibleIndex = 1;
            this.gridColumnSucursal.Width = 370;
            // 
            // gridColumnProyecto
            // 
            this.gridColumnProyecto.Caption = "Proyecto";
            this.gridColumnProyecto.FieldName = "Proyecto";
            this.gridColumnProyecto.Name = "gridColumnProyecto";
            this.gridColumnProyecto.OptionsColumn.AllowEdit = false;
            this.gridColumnProyecto.Visible = true;
            this.gridColumnProyecto.VisibleIndex = 2;
            this.gridColumnProyecto.Width = 162;
            // 
            // Division
            // 
            this.Division.Caption = "División";
            this.Division.FieldName = "Division";
            this.Division.Name = "Division";
            this.Division.OptionsColumn.AllowEdit = false;
            this.Division.Visible = true;
            this.Division.VisibleIndex = 3;
            this.Division.Width = 139;
            // 
            // gridControl1
            // 
            this.gridControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            gridLevelNode1.LevelTemplate = this.gridViewSucursal;
            gridLevelNode1.RelationName = "Sucursales";
            this.gridControl1.LevelTree.Nodes.AddRange(new DevExpress.XtraGrid.GridLevelNode[] {
            gridLevelNode1});
            this.gridControl1.Location = new System.Drawing.Point(0, 0);
            this.gridControl1.MainView = this.gridViewEmpresas;
            this.gridControl1.MenuManager = this.RibbonControl;
            this.gridControl1.Name = "gridControl1";
            this.gridControl1.Size = new System.Drawing.Size(846, 421);
            this.gridControl1.TabIndex = 0;
            this.gridControl1.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridViewEmpresas,
            this.gridViewSucursal});
            // 
            // gridViewEmpresas
            // 
            this.gridViewEmpresas.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.gridColumnID_Empresa,
            this.gridColumnEmpresa});
            this.gridViewEmpresas.GridControl = this.gridControl1;
            this.gridViewEmpresas.Name = "gridViewEmpresas";
            this.gridViewEmpresas.OptionsView.ColumnAutoWidth = false;
            // 
            // gridColumnID_Empresa
            // 
            this.gridColumnID_Empresa.Caption = "ID";
            this.gridColumnID_Empresa.FieldName = "ID_Empresa";
            this.gridColumnID_Empresa.Name = "gridColumnID_Empresa";
            this.gridColumnID_Empresa.OptionsColumn.AllowEdit = false;
            this.gridColumnID_Empresa.OptionsColumn.ReadOnly = true;
            this.gridColumnID_Empresa.Visible = true;
            this.gridColumnID_Empresa.VisibleIndex = 0;
            this.gridColumnID_Empresa.Width = 102;
            // 
            // gridColumnEmpresa
            // 
            this.gridColumnEmpresa.Caption = "Empresa";
            this.gridColumnEmpresa.FieldName = "Empresa";
            this.gridColumnEmpresa.Name = "gridColumnEmpresa";
            this.gridColumnEmpresa.OptionsColumn.AllowEdit = false;
            this.gridColumnEmpresa.OptionsColumn.ReadOnly = true;
            this.gridColumnEmpresa.Visible = true;
            this.gridColumnEmpresa.VisibleIndex = 1;
            this.gridColumnEmpresa.Width = 250;
            // 
            // ribbonPageHerramientas
            // 
            this.ribbonPageHerramientas.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroupHerramientas});
            this.ribbonPageHerramientas.Name = "ribbonPageHerramientas";
            this.ribbonPageHerramientas.Text = "Herramientas";
            // 
            // ribbonPageGroupHerramientas
            // 
            this.ribbonPageGroupHerramientas.ItemLinks.Add(this.barButtonItemGuardar);
            this.ribbonPageGroupHerramientas.ItemLinks.Add(this.barSubItemAgregar);
            this.ribbonPageGroupHerramientas.ItemLinks.Add(this.barButtonItemModificar);
            this.ribbonPageGroupHerramientas.ItemLinks.Add(this.barSubItemEliminar);
            this.ribbonPageGroupHerramientas.Name = "ribbonPageGroupHerramientas";
            this.ribbonPageGroupHerramientas.Text = "Herramientas";
            // 
            // barButtonItemGuardar
            // 
            this.barButtonItemGuardar.Caption = "Guardar";
            this.barButtonItemGuardar.Id = 16;
            this.barButtonItemGuardar.ImageOptions.LargeImageIndex = 7;
            this.barButtonItemGuardar.Name = "barButtonItemGuardar";
            this.barButtonItemGuardar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            toolTipTitleItem1.Text = "Guardar";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Permite guardar los cambios realizados en un archivo XML.";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "RalleNia";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipSeparatorItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.barButtonItemGuardar.SuperTip = superToolTip1;
            this.barButtonItemGuardar.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItemGuardar_ItemClick);
            // 
            // barSubItemAgregar
            // 
            this.barSubItemAgregar.Caption = "Agregar";
            this.barSubItemAgregar.Id = 13;
            this.barSubItemAgregar.ImageOptions.LargeImageIndex = 2;
            this.barSubItemAgregar.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.barButtonItemEmpresas),
            new DevExpress.XtraBars.LinkPersistInfo(this.barButtonItemAgregarSucursal)});
            this.barSubItemAgregar.Name = "barSubItemAgregar";
            this.barSubItemAgregar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            toolTipTitleItem3.Text = "Agregar";
            toolTipItem2.LeftIndent = 6;
            toolTipItem2.Text = "Nos permite agregar ya sea un nueva Empresa o una Sucursal a una Empresa";
            toolTipTitleItem4.LeftIndent = 6;
            toolTipTitleItem4.Text = "RalleNia";
            superToolTip2.Items.Add(toolTipTitleItem3);
            superToolTip2.Items.Add(toolTipItem2);
            superToolTip2.Items.Add(toolTipSeparatorItem2);
            superToolTip2.Items.Add(toolTipTitleItem4);
            this.barSubItemAgregar.SuperTip = superToolTip2;
            // 
            // barButtonItemEmpresas
            // 
            this.barButtonItemEmpresas.Caption = "Empresa";
            this.barButtonItemEmpresas.Id = 14;
            this.barButtonItemEmpresas.Name = "barButtonItemEmpresas";
            this.barButtonItemEmpresas.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItemEmpresas_ItemClick);
            // 
            // barButtonItemAgregarSucursal
            // 
            this.barButtonItemAgregarSucursal.Caption = "Sucursal";
            this.barButtonItemAgregarSucursal.Id = 15;
            this.barButtonItemAgregarSucursal.Name = "barButtonItemAgregarSucursal";
            this.barButtonItemAgregarSucursal.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItemAgregarSucursal_ItemClick);
            // 
            // barButtonItemModificar
            // 
            this.barButtonItemModificar.Caption = "Modificar";
            this.barButtonItemModificar.Id = 17;
            this.barButtonItemModificar.ImageOptions.LargeImageIndex = 4;
            this.barButtonItemModificar.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.barButtonItemModificarEmpresa),
            new DevExpress.XtraBars.LinkPersistInfo(this.barButtonItemModificarSucursal)});
            this.barButtonItemModificar.Name = "barButtonItemModificar";
            this.barButtonItemModificar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            toolTipTitleItem5.Text = "Modificar";
            toolTipItem3.LeftIndent = 6;
            toolTipItem3.Text = "Nos permite Modificar los datos de una Empresa o Sucursal seleccionada.";
            toolTipTitleItem6.LeftIndent = 6;
            toolTipTitleItem6.Text = "RalleNia";
            superToolTip3.Items.Add(toolTipTitleItem5);
            superToolTip3.Items.Add(toolTipItem3);
            superToolTip3.Items.Add(toolTipSeparatorItem3);
            superToolTip3.Items.Add(toolTipTitleItem6);
            this.barButtonItemModificar.SuperTip = superToolTip3;
            // 
            // barButtonItemModificarEmpresa
            // 
            this.barButtonItemModificarEmpresa.Caption = "Empresa";
            this.barButtonItemModificarEmpresa.Id = 19;
            this.barButtonItemModificarEmpresa.Name = "barButtonItemModificarEmpresa";
            this.barButtonItemModificarEmpresa.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItemModificarEmpresa_ItemClick);
            // 
            // barButtonItemModificarSucursal
            // 
            this.barButtonItemModificarSucursal.Caption = "Sucursal";
            this.barButtonItemModificarSucursal.Id = 20;
            this.barButtonItemModificarSucursal.Name = "barButtonItemModificarSucursal";
            this.barButtonItemModificarSucursal.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItemModificarSucursal_ItemClick);
            // 
            // barSubItemEliminar
            // 
            this.barSubItemEliminar.Caption = "Eliminar";
            this.barSubItemEliminar.Id = 21;
            this.barSubItemEliminar.ImageOptions.LargeImageIndex = 3;
            this.barSubItemEliminar.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.barButtonItemEliminarEmpresa),
            new DevExpress.XtraBars.LinkPersistInfo(this.barButtonItemEliminarSucursal)});
            this.barSubItemEliminar.Name = "barSubItemEliminar";
            this.barSubItemEliminar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            toolTipTitleItem7.Text = "Eliminar";
            toolTipItem4.LeftIndent = 6;
            toolTipItem4.Text = "Nos permite Eliminar una Empresa o Sucursal seleccionada, en el caso de la Empresa tambien eliminara las sucursales relacionadas.";
            toolTipTitleItem8.LeftIndent = 6;
            toolTipTitleItem8.Text = "RalleNia";
            superToolTip4.Items.Add(toolTipTitleItem7);
            superToolTip4.Items.Add(toolTipItem4);
            superToolTip4.Items.Add(toolTipSeparatorItem4);
            superToolTip4.Items.Add(toolTipTitleItem8);
            this.barSubItemEliminar.SuperTip = superToolTip4;
            // 
            // barButtonItemEliminarEmpresa
            // 
            this.barButtonItemEliminarEmpresa.Caption = "Empresa";
            this.barButtonItemEliminarEmpresa.Id = 22;
            this.barButtonItemEliminarEmpresa.Name = "barButtonItemEliminarEmpresa";
            this.barButtonItemEliminarEmpresa.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItemEliminarEmpresa_ItemClick);
            // 
            // barButtonItemEliminarSucursal
            // 
            this.barButtonItemEliminarSucursal.Caption = "Sucursal";
            this.barButtonItemEliminarSucursal.Id = 23;
            this.barButtonItemEliminarSucursal.Name = "barButtonItemEliminarSucursal";
            this.barButtonItemEliminarSucursal.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItemEliminarSucursal_ItemClick);
            // 
            // barButtonItemAgregar
            // 
            this.barButtonItemAgregar.ActAsDropDown = true;
            this.barButtonItemAgregar.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown;
            this.barButtonItemAgregar.Caption = "Agregar";
            this.barButtonItemAgregar.DropDownControl = this.popupMenu1;
            this.barButtonItemAgregar.Id = 9;
            this.barButtonItemAgregar.ImageOptions.LargeImageIndex = 2;
            this.barButtonItemAgregar.Name = "barButtonItemAgregar";
            this.barButtonItemAgregar.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph;
            this.barButtonItemAgregar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            // 
            // popupMenu1
            // 
            this.popupMenu1.Name = "popupMenu1";
            this.popupMenu1.Ribbon = this.RibbonControl;
            // 
            // LaregImageCollection
            // 
            this.LaregImageCollection.ImageSize = new System.Drawing.Size(32, 32);
            this.LaregImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("LaregImageCollection.ImageStream")));
            this.LaregImageCollection.Images.SetKeyName(0, "arrow-29261_640.png");
            this.LaregImageCollection.Images.SetKeyName(1, "button-29139_640.png");
            this.LaregImageCollection.Images.SetKeyName(2, "1416197557_678092-sign-add-128.png");
            this.LaregImageCollection.Images.SetKeyName(3, "1416197566_678069-sign-error-128.png");
            this.LaregImageCollection.Images.SetKeyName(4, "1416197594_pencil-128.png");
            this.LaregImageCollection.Images.SetKeyName(5, "1416197805_document-print-preview-128.png");
            this.LaregImageCollection.Images.SetKeyName(6, "1416197844_application-x-desktop.png");
            this.LaregImageCollection.Images.SetKeyName(7, "save_32x32.png");
            // 
            // barSubItem1
            // 
            this.barSubItem1.Caption = "barSubItem1";
            this.barSubItem1.Id = 12;
            this.barSubItem1.Name = "barSubItem1";
            // 
            // splashScreenManager1
            // 
            this.splashScreenManager1.ClosingDelay = 500;
            // 
            // barStaticItemProyecto
            // 
            this.barStaticItemProyecto.Id = 24;
            this.barStaticItemProyecto.Name = "barStaticItemProyecto";
            // 
            // xANP200113
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(846, 582);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "xANP200113";
            this.Text = "Configurar Empresas y Sucursales XML";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.xANP200113_FormClosing);
            this.Load += new System.EventHandler(this.xANP200113_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridViewSucursal)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridViewEmpresas)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.popupMenu1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LaregImageCollection)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private DevExpress.XtraBars.BarButtonItem barButtonItemAgregar;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPageHerramientas;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroupHerramientas;
        internal DevExpress.Utils.ImageCollection LaregImageCollection;
        private DevExpress.XtraGrid.GridControl gridControl1;
        private DevExpress.XtraGrid.Views.Grid.GridView gridViewEmpresas;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnID_Empresa;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnEmpresa;
        private DevExpress.XtraBars.PopupMenu popupMenu1;
        private DevExpress.XtraBars.BarSubItem barSubItem1;
        private DevExpress.XtraBars.BarSubItem barSubItemAgregar;
        private DevExpress.XtraBars.BarButtonItem barButtonItemEmpresas;
        private DevExpress.XtraBars.BarButtonItem barButtonItemAgregarSucursal;
        private DevExpress.XtraGrid.Views.Grid.GridView gridViewSucursal;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnID_EMpresa1;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnID_Sucursal;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnSucursal;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnProyecto;
        private DevExpress.XtraBars.BarButtonItem barButtonItemGuardar;
        private DevExpress.XtraBars.BarSubItem barButtonItemModificar;
        private DevExpress.XtraBars.BarButtonItem barButtonItemModificarEmpresa;
        private DevExpress.XtraBars.BarButtonItem barButtonItemModificarSucursal;
        private DevExpress.XtraBars.BarSubItem barSubItemEliminar;
        private DevExpress.XtraBars.BarButtonItem barButtonItemEliminarEmpresa;
        private DevExpress.XtraBars.BarButtonItem barButtonItemEliminarSucursal;
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
        private DevExpress.XtraGrid.Columns.GridColumn Division;
        private DevExpress.XtraBars.BarStaticItem barStaticItemProyecto;
    }
}
