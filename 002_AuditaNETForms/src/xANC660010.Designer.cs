namespace AuditaNET.Forms
{
  partial class xANC660010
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
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC660010));
      this.AccionesribbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
      this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
      this.VerXMLbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
      this.VerPDFbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
      this.ExcelBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
      this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
      this.SearchSimpleButton = new DevExpress.XtraEditors.SimpleButton();
      this.TypeDateRadioGroup = new DevExpress.XtraEditors.RadioGroup();
      this.OrigenComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
      this.FechaFinDateEdit = new DevExpress.XtraEditors.DateEdit();
      this.FechaInicioDateEdit = new DevExpress.XtraEditors.DateEdit();
      this.PagosGridControl = new DevExpress.XtraGrid.GridControl();
      this.PagosGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
      this.IdGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
      this.RFCReceptorgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
      this.RFCEmisorgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
      this.RazonEmisorGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
      this.SerieSATGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
      this.FoliosatGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
      this.UUIDgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
      this.MontoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
      this.FechaPagoSATgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
      this.FechaTimbradoSATGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
      this.FechaFacturacionGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
      this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
      this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
      this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
      this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
      this.layoutControlItem5 = new DevExpress.XtraLayout.LayoutControlItem();
      this.layoutControlItem6 = new DevExpress.XtraLayout.LayoutControlItem();
      this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
      ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
      this.ClientPanel.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
      this.layoutControl1.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.TypeDateRadioGroup.Properties)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.OrigenComboBoxEdit.Properties)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.FechaFinDateEdit.Properties.CalendarTimeProperties)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.FechaFinDateEdit.Properties)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.FechaInicioDateEdit.Properties.CalendarTimeProperties)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.FechaInicioDateEdit.Properties)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.PagosGridControl)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.PagosGridView)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
      this.SuspendLayout();
      // 
      // RibbonControl
      // 
      this.RibbonControl.ExpandCollapseItem.Id = 0;
      this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.VerXMLbarButtonItem,
            this.VerPDFbarButtonItem,
            this.ExcelBarButtonItem});
      this.RibbonControl.MaxItemId = 12;
      this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.AccionesribbonPage});
      this.RibbonControl.Size = new System.Drawing.Size(915, 130);
      this.RibbonControl.Toolbar.ShowCustomizeItem = false;
      // 
      // ClientPanel
      // 
      this.ClientPanel.Controls.Add(this.layoutControl1);
      this.ClientPanel.Location = new System.Drawing.Point(0, 130);
      this.ClientPanel.Size = new System.Drawing.Size(915, 421);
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
      // AccionesribbonPage
      // 
      this.AccionesribbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1});
      this.AccionesribbonPage.Name = "AccionesribbonPage";
      this.AccionesribbonPage.Text = "Acciones";
      // 
      // ribbonPageGroup1
      // 
      this.ribbonPageGroup1.ItemLinks.Add(this.VerXMLbarButtonItem);
      this.ribbonPageGroup1.ItemLinks.Add(this.VerPDFbarButtonItem);
      this.ribbonPageGroup1.ItemLinks.Add(this.ExcelBarButtonItem);
      this.ribbonPageGroup1.Name = "ribbonPageGroup1";
      this.ribbonPageGroup1.Text = "Acciones";
      // 
      // VerXMLbarButtonItem
      // 
      this.VerXMLbarButtonItem.Caption = "XML";
      this.VerXMLbarButtonItem.Id = 9;
      this.VerXMLbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._5;
      this.VerXMLbarButtonItem.Name = "VerXMLbarButtonItem";
      this.VerXMLbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.VerXMLbarButtonItem_ItemClick);
      // 
      // VerPDFbarButtonItem
      // 
      this.VerPDFbarButtonItem.Caption = "PDF";
      this.VerPDFbarButtonItem.Id = 10;
      this.VerPDFbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._6;
      this.VerPDFbarButtonItem.Name = "VerPDFbarButtonItem";
      this.VerPDFbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.VerPDFbarButtonItem_ItemClick);
      // 
      // ExcelBarButtonItem
      // 
      this.ExcelBarButtonItem.Caption = "Excel";
      this.ExcelBarButtonItem.Id = 11;
      this.ExcelBarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._2;
      this.ExcelBarButtonItem.Name = "ExcelBarButtonItem";
      this.ExcelBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExcelBarButtonItem_ItemClick);
      // 
      // layoutControl1
      // 
      this.layoutControl1.Controls.Add(this.SearchSimpleButton);
      this.layoutControl1.Controls.Add(this.TypeDateRadioGroup);
      this.layoutControl1.Controls.Add(this.OrigenComboBoxEdit);
      this.layoutControl1.Controls.Add(this.FechaFinDateEdit);
      this.layoutControl1.Controls.Add(this.FechaInicioDateEdit);
      this.layoutControl1.Controls.Add(this.PagosGridControl);
      this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
      this.layoutControl1.Location = new System.Drawing.Point(0, 0);
      this.layoutControl1.Name = "layoutControl1";
      this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
      this.layoutControl1.Root = this.layoutControlGroup1;
      this.layoutControl1.Size = new System.Drawing.Size(915, 421);
      this.layoutControl1.TabIndex = 0;
      this.layoutControl1.Text = "layoutControl1";
      // 
      // SearchSimpleButton
      // 
      this.SearchSimpleButton.Location = new System.Drawing.Point(773, 12);
      this.SearchSimpleButton.Name = "SearchSimpleButton";
      this.SearchSimpleButton.Size = new System.Drawing.Size(120, 22);
      this.SearchSimpleButton.StyleController = this.layoutControl1;
      this.SearchSimpleButton.TabIndex = 9;
      this.SearchSimpleButton.Text = "Buscar";
      this.SearchSimpleButton.Click += new System.EventHandler(this.SearchSimpleButton_Click);
      // 
      // TypeDateRadioGroup
      // 
      this.TypeDateRadioGroup.AutoSizeInLayoutControl = true;
      this.TypeDateRadioGroup.EditValue = ((short)(0));
      this.TypeDateRadioGroup.Location = new System.Drawing.Point(546, 12);
      this.TypeDateRadioGroup.MenuManager = this.RibbonControl;
      this.TypeDateRadioGroup.Name = "TypeDateRadioGroup";
      this.TypeDateRadioGroup.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
      this.TypeDateRadioGroup.Properties.Appearance.Options.UseBackColor = true;
      this.TypeDateRadioGroup.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
      this.TypeDateRadioGroup.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(((short)(0)), "Fecha Pago"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(((short)(1)), "Fecha Timbrado")});
      this.TypeDateRadioGroup.Size = new System.Drawing.Size(223, 23);
      this.TypeDateRadioGroup.StyleController = this.layoutControl1;
      this.TypeDateRadioGroup.TabIndex = 8;
      // 
      // OrigenComboBoxEdit
      // 
      this.OrigenComboBoxEdit.Location = new System.Drawing.Point(410, 12);
      this.OrigenComboBoxEdit.MenuManager = this.RibbonControl;
      this.OrigenComboBoxEdit.Name = "OrigenComboBoxEdit";
      this.OrigenComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
      this.OrigenComboBoxEdit.Properties.Items.AddRange(new object[] {
            "Clientes",
            "Proveedores"});
      this.OrigenComboBoxEdit.Size = new System.Drawing.Size(129, 20);
      this.OrigenComboBoxEdit.StyleController = this.layoutControl1;
      this.OrigenComboBoxEdit.TabIndex = 7;
      // 
      // FechaFinDateEdit
      // 
      this.FechaFinDateEdit.EditValue = null;
      this.FechaFinDateEdit.Location = new System.Drawing.Point(259, 12);
      this.FechaFinDateEdit.MenuManager = this.RibbonControl;
      this.FechaFinDateEdit.Name = "FechaFinDateEdit";
      this.FechaFinDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
      this.FechaFinDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
      this.FechaFinDateEdit.Size = new System.Drawing.Size(103, 20);
      this.FechaFinDateEdit.StyleController = this.layoutControl1;
      this.FechaFinDateEdit.TabIndex = 6;
      // 
      // FechaInicioDateEdit
      // 
      this.FechaInicioDateEdit.EditValue = null;
      this.FechaInicioDateEdit.Location = new System.Drawing.Point(81, 12);
      this.FechaInicioDateEdit.MenuManager = this.RibbonControl;
      this.FechaInicioDateEdit.Name = "FechaInicioDateEdit";
      this.FechaInicioDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
      this.FechaInicioDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
      this.FechaInicioDateEdit.Size = new System.Drawing.Size(116, 20);
      this.FechaInicioDateEdit.StyleController = this.layoutControl1;
      this.FechaInicioDateEdit.TabIndex = 5;
      // 
      // PagosGridControl
      // 
      this.PagosGridControl.Location = new System.Drawing.Point(12, 39);
      this.PagosGridControl.MainView = this.PagosGridView;
      this.PagosGridControl.MenuManager = this.RibbonControl;
      this.PagosGridControl.Name = "PagosGridControl";
      this.PagosGridControl.Size = new System.Drawing.Size(891, 370);
      this.PagosGridControl.TabIndex = 4;
      this.PagosGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.PagosGridView});
      // 
      // PagosGridView
      // 
      this.PagosGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.IdGridColumn,
            this.RFCReceptorgridColumn,
            this.RFCEmisorgridColumn,
            this.RazonEmisorGridColumn,
            this.SerieSATGridColumn,
            this.FoliosatGridColumn,
            this.UUIDgridColumn,
            this.MontoGridColumn,
            this.FechaPagoSATgridColumn,
            this.FechaTimbradoSATGridColumn,
            this.FechaFacturacionGridColumn});
      this.PagosGridView.GridControl = this.PagosGridControl;
      this.PagosGridView.Name = "PagosGridView";
      this.PagosGridView.OptionsBehavior.Editable = false;
      this.PagosGridView.OptionsSelection.MultiSelect = true;
      this.PagosGridView.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect;
      this.PagosGridView.OptionsView.ShowAutoFilterRow = true;
      this.PagosGridView.OptionsView.ShowFooter = true;
      this.PagosGridView.OptionsView.ShowViewCaption = true;
      // 
      // IdGridColumn
      // 
      this.IdGridColumn.Caption = "ID";
      this.IdGridColumn.FieldName = "ID";
      this.IdGridColumn.Name = "IdGridColumn";
      this.IdGridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "ID", "{0}")});
      this.IdGridColumn.Visible = true;
      this.IdGridColumn.VisibleIndex = 1;
      // 
      // RFCReceptorgridColumn
      // 
      this.RFCReceptorgridColumn.Caption = "RFC Receptor";
      this.RFCReceptorgridColumn.FieldName = "RFCRECEPTORSAT";
      this.RFCReceptorgridColumn.Name = "RFCReceptorgridColumn";
      this.RFCReceptorgridColumn.Visible = true;
      this.RFCReceptorgridColumn.VisibleIndex = 2;
      // 
      // RFCEmisorgridColumn
      // 
      this.RFCEmisorgridColumn.Caption = "RFC Emisor";
      this.RFCEmisorgridColumn.FieldName = "RFCEMISORSAT";
      this.RFCEmisorgridColumn.Name = "RFCEmisorgridColumn";
      this.RFCEmisorgridColumn.Visible = true;
      this.RFCEmisorgridColumn.VisibleIndex = 3;
      // 
      // RazonEmisorGridColumn
      // 
      this.RazonEmisorGridColumn.Caption = "Razón Social Emisor";
      this.RazonEmisorGridColumn.FieldName = "RAZONSOCIALEMISORSAT";
      this.RazonEmisorGridColumn.Name = "RazonEmisorGridColumn";
      this.RazonEmisorGridColumn.Visible = true;
      this.RazonEmisorGridColumn.VisibleIndex = 4;
      // 
      // SerieSATGridColumn
      // 
      this.SerieSATGridColumn.Caption = "Serie";
      this.SerieSATGridColumn.FieldName = "SERIESAT";
      this.SerieSATGridColumn.Name = "SerieSATGridColumn";
      this.SerieSATGridColumn.Visible = true;
      this.SerieSATGridColumn.VisibleIndex = 5;
      // 
      // FoliosatGridColumn
      // 
      this.FoliosatGridColumn.Caption = "Folio";
      this.FoliosatGridColumn.FieldName = "FOLIOSAT";
      this.FoliosatGridColumn.Name = "FoliosatGridColumn";
      this.FoliosatGridColumn.Visible = true;
      this.FoliosatGridColumn.VisibleIndex = 6;
      // 
      // UUIDgridColumn
      // 
      this.UUIDgridColumn.Caption = "UUID";
      this.UUIDgridColumn.FieldName = "UUIDSAT";
      this.UUIDgridColumn.Name = "UUIDgridColumn";
      this.UUIDgridColumn.Visible = true;
      this.UUIDgridColumn.VisibleIndex = 7;
      // 
      // MontoGridColumn
      // 
      this.MontoGridColumn.Caption = "MONTO";
      this.MontoGridColumn.FieldName = "MONTOSAT";
      this.MontoGridColumn.Name = "MontoGridColumn";
      this.MontoGridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "MONTOSAT", "SUMA={0:#.##}")});
      this.MontoGridColumn.Visible = true;
      this.MontoGridColumn.VisibleIndex = 8;
      // 
      // FechaPagoSATgridColumn
      // 
      this.FechaPagoSATgridColumn.Caption = "Fecha de Pago";
      this.FechaPagoSATgridColumn.FieldName = "FECHAPAGOSAT";
      this.FechaPagoSATgridColumn.Name = "FechaPagoSATgridColumn";
      this.FechaPagoSATgridColumn.Visible = true;
      this.FechaPagoSATgridColumn.VisibleIndex = 9;
      // 
      // FechaTimbradoSATGridColumn
      // 
      this.FechaTimbradoSATGridColumn.Caption = "Fecha Timbrado";
      this.FechaTimbradoSATGridColumn.FieldName = "FECHATIMBRADOSAT";
      this.FechaTimbradoSATGridColumn.Name = "FechaTimbradoSATGridColumn";
      this.FechaTimbradoSATGridColumn.Visible = true;
      this.FechaTimbradoSATGridColumn.VisibleIndex = 10;
      // 
      // FechaFacturacionGridColumn
      // 
      this.FechaFacturacionGridColumn.Caption = "Fecha Facturación";
      this.FechaFacturacionGridColumn.FieldName = "FECHAFACTURACIONSAT";
      this.FechaFacturacionGridColumn.Name = "FechaFacturacionGridColumn";
      this.FechaFacturacionGridColumn.Visible = true;
      this.FechaFacturacionGridColumn.VisibleIndex = 11;
      // 
      // layoutControlGroup1
      // 
      this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
      this.layoutControlGroup1.GroupBordersVisible = false;
      this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1,
            this.layoutControlItem3,
            this.layoutControlItem4,
            this.layoutControlItem5,
            this.layoutControlItem6,
            this.layoutControlItem2});
      this.layoutControlGroup1.Name = "layoutControlGroup1";
      this.layoutControlGroup1.Size = new System.Drawing.Size(915, 421);
      this.layoutControlGroup1.TextVisible = false;
      // 
      // layoutControlItem1
      // 
      this.layoutControlItem1.Control = this.PagosGridControl;
      this.layoutControlItem1.Location = new System.Drawing.Point(0, 27);
      this.layoutControlItem1.Name = "layoutControlItem1";
      this.layoutControlItem1.Size = new System.Drawing.Size(895, 374);
      this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
      this.layoutControlItem1.TextVisible = false;
      // 
      // layoutControlItem3
      // 
      this.layoutControlItem3.Control = this.FechaFinDateEdit;
      this.layoutControlItem3.FillControlToClientArea = false;
      this.layoutControlItem3.Location = new System.Drawing.Point(189, 0);
      this.layoutControlItem3.MaxSize = new System.Drawing.Size(165, 27);
      this.layoutControlItem3.MinSize = new System.Drawing.Size(165, 27);
      this.layoutControlItem3.Name = "layoutControlItem3";
      this.layoutControlItem3.Size = new System.Drawing.Size(165, 27);
      this.layoutControlItem3.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
      this.layoutControlItem3.Spacing = new DevExpress.XtraLayout.Utils.Padding(7, 0, 0, 0);
      this.layoutControlItem3.Text = "Fecha Fin";
      this.layoutControlItem3.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize;
      this.layoutControlItem3.TextLocation = DevExpress.Utils.Locations.Left;
      this.layoutControlItem3.TextSize = new System.Drawing.Size(46, 13);
      this.layoutControlItem3.TextToControlDistance = 5;
      // 
      // layoutControlItem4
      // 
      this.layoutControlItem4.Control = this.OrigenComboBoxEdit;
      this.layoutControlItem4.FillControlToClientArea = false;
      this.layoutControlItem4.Location = new System.Drawing.Point(354, 0);
      this.layoutControlItem4.MaxSize = new System.Drawing.Size(177, 27);
      this.layoutControlItem4.MinSize = new System.Drawing.Size(177, 27);
      this.layoutControlItem4.Name = "layoutControlItem4";
      this.layoutControlItem4.Size = new System.Drawing.Size(177, 27);
      this.layoutControlItem4.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
      this.layoutControlItem4.Spacing = new DevExpress.XtraLayout.Utils.Padding(7, 0, 0, 0);
      this.layoutControlItem4.Text = "Origen";
      this.layoutControlItem4.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize;
      this.layoutControlItem4.TextLocation = DevExpress.Utils.Locations.Left;
      this.layoutControlItem4.TextSize = new System.Drawing.Size(32, 13);
      this.layoutControlItem4.TextToControlDistance = 5;
      // 
      // layoutControlItem5
      // 
      this.layoutControlItem5.Control = this.TypeDateRadioGroup;
      this.layoutControlItem5.FillControlToClientArea = false;
      this.layoutControlItem5.Location = new System.Drawing.Point(531, 0);
      this.layoutControlItem5.MaxSize = new System.Drawing.Size(230, 27);
      this.layoutControlItem5.MinSize = new System.Drawing.Size(230, 27);
      this.layoutControlItem5.Name = "layoutControlItem5";
      this.layoutControlItem5.Size = new System.Drawing.Size(230, 27);
      this.layoutControlItem5.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
      this.layoutControlItem5.Text = " ";
      this.layoutControlItem5.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize;
      this.layoutControlItem5.TextLocation = DevExpress.Utils.Locations.Left;
      this.layoutControlItem5.TextSize = new System.Drawing.Size(3, 13);
      this.layoutControlItem5.TextToControlDistance = 0;
      this.layoutControlItem5.TrimClientAreaToControl = false;
      // 
      // layoutControlItem6
      // 
      this.layoutControlItem6.Control = this.SearchSimpleButton;
      this.layoutControlItem6.FillControlToClientArea = false;
      this.layoutControlItem6.Location = new System.Drawing.Point(761, 0);
      this.layoutControlItem6.MaxSize = new System.Drawing.Size(124, 27);
      this.layoutControlItem6.MinSize = new System.Drawing.Size(124, 27);
      this.layoutControlItem6.Name = "layoutControlItem6";
      this.layoutControlItem6.Size = new System.Drawing.Size(134, 27);
      this.layoutControlItem6.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
      this.layoutControlItem6.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize;
      this.layoutControlItem6.TextLocation = DevExpress.Utils.Locations.Left;
      this.layoutControlItem6.TextSize = new System.Drawing.Size(0, 0);
      this.layoutControlItem6.TextToControlDistance = 0;
      this.layoutControlItem6.TextVisible = false;
      // 
      // layoutControlItem2
      // 
      this.layoutControlItem2.Control = this.FechaInicioDateEdit;
      this.layoutControlItem2.FillControlToClientArea = false;
      this.layoutControlItem2.Location = new System.Drawing.Point(0, 0);
      this.layoutControlItem2.MaxSize = new System.Drawing.Size(189, 27);
      this.layoutControlItem2.MinSize = new System.Drawing.Size(189, 27);
      this.layoutControlItem2.Name = "layoutControlItem2";
      this.layoutControlItem2.Size = new System.Drawing.Size(189, 27);
      this.layoutControlItem2.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
      this.layoutControlItem2.Spacing = new DevExpress.XtraLayout.Utils.Padding(7, 0, 0, 0);
      this.layoutControlItem2.Text = "Fecha Inicio";
      this.layoutControlItem2.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize;
      this.layoutControlItem2.TextLocation = DevExpress.Utils.Locations.Left;
      this.layoutControlItem2.TextSize = new System.Drawing.Size(57, 13);
      this.layoutControlItem2.TextToControlDistance = 5;
      // 
      // xANC660010
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(915, 582);
      this.Name = "xANC660010";
      this.Text = "xANC660010";
      this.Load += new System.EventHandler(this.xANC660010_Load);
      ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
      this.ClientPanel.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
      this.layoutControl1.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.TypeDateRadioGroup.Properties)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.OrigenComboBoxEdit.Properties)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.FechaFinDateEdit.Properties.CalendarTimeProperties)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.FechaFinDateEdit.Properties)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.FechaInicioDateEdit.Properties.CalendarTimeProperties)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.FechaInicioDateEdit.Properties)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.PagosGridControl)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.PagosGridView)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
      this.ResumeLayout(false);
      this.PerformLayout();

    }

    #endregion

    private DevExpress.XtraBars.BarButtonItem VerXMLbarButtonItem;
    private DevExpress.XtraBars.BarButtonItem VerPDFbarButtonItem;
    private DevExpress.XtraBars.Ribbon.RibbonPage AccionesribbonPage;
    private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
    private DevExpress.XtraLayout.LayoutControl layoutControl1;
    private DevExpress.XtraEditors.SimpleButton SearchSimpleButton;
    private DevExpress.XtraEditors.RadioGroup TypeDateRadioGroup;
    private DevExpress.XtraEditors.ComboBoxEdit OrigenComboBoxEdit;
    private DevExpress.XtraEditors.DateEdit FechaFinDateEdit;
    private DevExpress.XtraEditors.DateEdit FechaInicioDateEdit;
    private DevExpress.XtraGrid.GridControl PagosGridControl;
    private DevExpress.XtraGrid.Views.Grid.GridView PagosGridView;
    private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
    private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
    private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
    private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
    private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
    private DevExpress.XtraLayout.LayoutControlItem layoutControlItem6;
    private DevExpress.XtraLayout.LayoutControlItem layoutControlItem5;
    private DevExpress.XtraBars.BarButtonItem ExcelBarButtonItem;
    private DevExpress.XtraGrid.Columns.GridColumn IdGridColumn;
    private DevExpress.XtraGrid.Columns.GridColumn RFCReceptorgridColumn;
    private DevExpress.XtraGrid.Columns.GridColumn RFCEmisorgridColumn;
    private DevExpress.XtraGrid.Columns.GridColumn RazonEmisorGridColumn;
    private DevExpress.XtraGrid.Columns.GridColumn SerieSATGridColumn;
    private DevExpress.XtraGrid.Columns.GridColumn FoliosatGridColumn;
    private DevExpress.XtraGrid.Columns.GridColumn UUIDgridColumn;
    private DevExpress.XtraGrid.Columns.GridColumn MontoGridColumn;
    private DevExpress.XtraGrid.Columns.GridColumn FechaPagoSATgridColumn;
    private DevExpress.XtraGrid.Columns.GridColumn FechaTimbradoSATGridColumn;
    private DevExpress.XtraGrid.Columns.GridColumn FechaFacturacionGridColumn;
  }
}
