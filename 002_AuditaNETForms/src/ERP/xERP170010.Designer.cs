namespace AuditaNET.Forms.ERP
{
    partial class xERP170010
    {
        /// <summary> 
        /// Variable del diseñador requerida.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Limpiar los recursos que se estén usando.
        /// </summary>
        /// <param name="disposing">true si los recursos administrados se deben desechar; false en caso contrario.</param>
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
        /// Método necesario para admitir el Diseñador. No se puede modificar
        /// el contenido de este método con el editor de código.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xERP170010));
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.EditSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.groupControl1 = new DevExpress.XtraEditors.GroupControl();
            this.layoutControl2 = new DevExpress.XtraLayout.LayoutControl();
            this.EstatuscheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.BooksGridLookUpEdit = new DevExpress.XtraEditors.GridLookUpEdit();
            this.gridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.BookGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TypeRadioGroup = new DevExpress.XtraEditors.RadioGroup();
            this.ValorButtonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.AyudaDefaultToolTipController = new DevExpress.Utils.DefaultToolTipController(this.components);
            this.CancelSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.OkSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.ValorTextEdit = new DevExpress.XtraEditors.TextEdit();
            this.FieldComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.OperatorGridLookUpEdit = new DevExpress.XtraEditors.GridLookUpEdit();
            this.gridLookUpEdit2View = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.ConditionalGridLookUpEdit = new DevExpress.XtraEditors.GridLookUpEdit();
            this.gridLookUpEdit1View = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem5 = new DevExpress.XtraLayout.LayoutControlItem();
            this.ValorLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem7 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem8 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem2 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.MultiValorLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem6 = new DevExpress.XtraLayout.LayoutControlItem();
            this.BooksLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem11 = new DevExpress.XtraLayout.LayoutControlItem();
            this.DeleteSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.AddSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.ExceptionsGridControl = new DevExpress.XtraGrid.GridControl();
            this.ExceptionsGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.ConditionalGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FieldgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.OperatorGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ValueGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SectionGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SQLgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.BookNamegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Root = new DevExpress.XtraLayout.LayoutControlGroup();
            this.NewLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem4 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlItem9 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem10 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.SaveBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.defaultToolTipController1 = new DevExpress.Utils.DefaultToolTipController(this.components);
            this.EstatusGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).BeginInit();
            this.groupControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl2)).BeginInit();
            this.layoutControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.EstatuscheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.BooksGridLookUpEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TypeRadioGroup.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ValorButtonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ValorTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FieldComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.OperatorGridLookUpEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridLookUpEdit2View)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ConditionalGridLookUpEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridLookUpEdit1View)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ValorLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem7)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem8)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MultiValorLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.BooksLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem11)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ExceptionsGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ExceptionsGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Root)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.NewLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem9)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem10)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            // 
            // 
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.SaveBarButtonItem});
            this.RibbonControl.MaxItemId = 10;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.Size = new System.Drawing.Size(800, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.defaultToolTipController1.SetAllowHtmlText(this.ClientPanel, DevExpress.Utils.DefaultBoolean.Default);
            this.AyudaDefaultToolTipController.SetAllowHtmlText(this.ClientPanel, DevExpress.Utils.DefaultBoolean.Default);
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(800, 438);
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
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.EditSimpleButton);
            this.layoutControl1.Controls.Add(this.groupControl1);
            this.layoutControl1.Controls.Add(this.DeleteSimpleButton);
            this.layoutControl1.Controls.Add(this.AddSimpleButton);
            this.layoutControl1.Controls.Add(this.ExceptionsGridControl);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(1215, 210, 650, 400);
            this.layoutControl1.Root = this.Root;
            this.layoutControl1.Size = new System.Drawing.Size(800, 438);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // EditSimpleButton
            // 
            this.EditSimpleButton.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("EditSimpleButton.ImageOptions.Image")));
            this.EditSimpleButton.Location = new System.Drawing.Point(750, 267);
            this.EditSimpleButton.Name = "EditSimpleButton";
            this.EditSimpleButton.Size = new System.Drawing.Size(38, 36);
            this.EditSimpleButton.StyleController = this.layoutControl1;
            this.EditSimpleButton.TabIndex = 14;
            this.EditSimpleButton.Text = "                                              ";
            this.EditSimpleButton.Click += new System.EventHandler(this.EditSimpleButton_Click);
            // 
            // groupControl1
            // 
            this.groupControl1.Controls.Add(this.layoutControl2);
            this.groupControl1.Location = new System.Drawing.Point(12, 12);
            this.groupControl1.Name = "groupControl1";
            this.groupControl1.Size = new System.Drawing.Size(776, 171);
            this.groupControl1.TabIndex = 4;
            this.groupControl1.Text = "Nuevo";
            this.groupControl1.ToolTipController = this.AyudaDefaultToolTipController.DefaultController;
            // 
            // layoutControl2
            // 
            this.layoutControl2.Controls.Add(this.EstatuscheckEdit);
            this.layoutControl2.Controls.Add(this.BooksGridLookUpEdit);
            this.layoutControl2.Controls.Add(this.TypeRadioGroup);
            this.layoutControl2.Controls.Add(this.ValorButtonEdit);
            this.layoutControl2.Controls.Add(this.CancelSimpleButton);
            this.layoutControl2.Controls.Add(this.OkSimpleButton);
            this.layoutControl2.Controls.Add(this.ValorTextEdit);
            this.layoutControl2.Controls.Add(this.FieldComboBoxEdit);
            this.layoutControl2.Controls.Add(this.OperatorGridLookUpEdit);
            this.layoutControl2.Controls.Add(this.ConditionalGridLookUpEdit);
            this.layoutControl2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl2.Location = new System.Drawing.Point(2, 20);
            this.layoutControl2.Name = "layoutControl2";
            this.layoutControl2.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(48, 72, 650, 400);
            this.layoutControl2.Root = this.layoutControlGroup1;
            this.layoutControl2.Size = new System.Drawing.Size(772, 149);
            this.layoutControl2.TabIndex = 0;
            this.layoutControl2.Text = "layoutControl2";
            // 
            // EstatuscheckEdit
            // 
            this.EstatuscheckEdit.Location = new System.Drawing.Point(12, 115);
            this.EstatuscheckEdit.MenuManager = this.RibbonControl;
            this.EstatuscheckEdit.Name = "EstatuscheckEdit";
            this.EstatuscheckEdit.Properties.Caption = "Activo";
            this.EstatuscheckEdit.Size = new System.Drawing.Size(232, 19);
            this.EstatuscheckEdit.StyleController = this.layoutControl2;
            this.EstatuscheckEdit.TabIndex = 14;
            // 
            // BooksGridLookUpEdit
            // 
            this.BooksGridLookUpEdit.Location = new System.Drawing.Point(79, -9);
            this.BooksGridLookUpEdit.MenuManager = this.RibbonControl;
            this.BooksGridLookUpEdit.Name = "BooksGridLookUpEdit";
            this.BooksGridLookUpEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.BooksGridLookUpEdit.Properties.DisplayMember = "des_bloq";
            this.BooksGridLookUpEdit.Properties.PopupView = this.gridView1;
            this.BooksGridLookUpEdit.Size = new System.Drawing.Size(664, 20);
            this.BooksGridLookUpEdit.StyleController = this.layoutControl2;
            this.BooksGridLookUpEdit.TabIndex = 13;
            this.BooksGridLookUpEdit.EditValueChanged += new System.EventHandler(this.BooksGridLookUpEdit_EditValueChanged);
            // 
            // gridView1
            // 
            this.gridView1.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.BookGridColumn});
            this.gridView1.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus;
            this.gridView1.Name = "gridView1";
            this.gridView1.OptionsSelection.EnableAppearanceFocusedCell = false;
            this.gridView1.OptionsView.ShowGroupPanel = false;
            // 
            // BookGridColumn
            // 
            this.BookGridColumn.Caption = "Book";
            this.BookGridColumn.FieldName = "des_bloq";
            this.BookGridColumn.Name = "BookGridColumn";
            this.BookGridColumn.Visible = true;
            this.BookGridColumn.VisibleIndex = 0;
            // 
            // TypeRadioGroup
            // 
            this.TypeRadioGroup.EditValue = "Encabezado";
            this.TypeRadioGroup.Location = new System.Drawing.Point(76, 15);
            this.TypeRadioGroup.Margin = new System.Windows.Forms.Padding(0);
            this.TypeRadioGroup.MaximumSize = new System.Drawing.Size(0, 22);
            this.TypeRadioGroup.MenuManager = this.RibbonControl;
            this.TypeRadioGroup.MinimumSize = new System.Drawing.Size(0, 20);
            this.TypeRadioGroup.Name = "TypeRadioGroup";
            this.TypeRadioGroup.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.TypeRadioGroup.Properties.Appearance.Options.UseBackColor = true;
            this.TypeRadioGroup.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.TypeRadioGroup.Properties.ColumnIndent = 30;
            this.TypeRadioGroup.Properties.Columns = 2;
            this.TypeRadioGroup.Properties.ItemHorzAlignment = DevExpress.XtraEditors.RadioItemHorzAlignment.Left;
            this.TypeRadioGroup.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem("Encabezado", "Pago"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem("Detalle", "Factura")});
            this.TypeRadioGroup.Properties.ItemsLayout = DevExpress.XtraEditors.RadioGroupItemsLayout.Flow;
            this.TypeRadioGroup.Size = new System.Drawing.Size(667, 22);
            this.TypeRadioGroup.StyleController = this.layoutControl2;
            this.TypeRadioGroup.TabIndex = 12;
            this.TypeRadioGroup.SelectedIndexChanged += new System.EventHandler(this.TypeRadioGroup_SelectedIndexChanged);
            // 
            // ValorButtonEdit
            // 
            this.ValorButtonEdit.Location = new System.Drawing.Point(79, 67);
            this.ValorButtonEdit.MenuManager = this.RibbonControl;
            this.ValorButtonEdit.Name = "ValorButtonEdit";
            this.ValorButtonEdit.Properties.Appearance.BackColor = System.Drawing.Color.White;
            this.ValorButtonEdit.Properties.Appearance.Options.UseBackColor = true;
            this.ValorButtonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.ValorButtonEdit.Properties.ReadOnly = true;
            this.ValorButtonEdit.Size = new System.Drawing.Size(664, 20);
            this.ValorButtonEdit.StyleController = this.layoutControl2;
            this.ValorButtonEdit.TabIndex = 11;
            this.ValorButtonEdit.ToolTip = "Para valores multiples, deben ser separados por un \"Enter\" o salto de linea. \r\nEs" +
    "te será el delimitador para considerar que son diferentes valores.\r\nEjemplo:\r\nX" +
    "AXX010101000\r\nXEX010101000";
            this.ValorButtonEdit.ToolTipController = this.AyudaDefaultToolTipController.DefaultController;
            this.ValorButtonEdit.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information;
            this.ValorButtonEdit.ToolTipTitle = "Información";
            this.ValorButtonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.ValorButtonEdit_ButtonClick);
            // 
            // CancelSimpleButton
            // 
            this.CancelSimpleButton.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("CancelSimpleButton.ImageOptions.Image")));
            this.CancelSimpleButton.Location = new System.Drawing.Point(612, 115);
            this.CancelSimpleButton.MaximumSize = new System.Drawing.Size(0, 26);
            this.CancelSimpleButton.MinimumSize = new System.Drawing.Size(0, 26);
            this.CancelSimpleButton.Name = "CancelSimpleButton";
            this.CancelSimpleButton.Size = new System.Drawing.Size(131, 26);
            this.CancelSimpleButton.StyleController = this.layoutControl2;
            this.CancelSimpleButton.TabIndex = 10;
            this.CancelSimpleButton.Text = "Cancelar";
            this.CancelSimpleButton.Click += new System.EventHandler(this.CancelSimpleButton_Click);
            // 
            // OkSimpleButton
            // 
            this.OkSimpleButton.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("OkSimpleButton.ImageOptions.Image")));
            this.OkSimpleButton.Location = new System.Drawing.Point(485, 115);
            this.OkSimpleButton.MaximumSize = new System.Drawing.Size(147, 26);
            this.OkSimpleButton.MinimumSize = new System.Drawing.Size(0, 26);
            this.OkSimpleButton.Name = "OkSimpleButton";
            this.OkSimpleButton.Size = new System.Drawing.Size(123, 26);
            this.OkSimpleButton.StyleController = this.layoutControl2;
            this.OkSimpleButton.TabIndex = 9;
            this.OkSimpleButton.Text = "Aceptar";
            this.OkSimpleButton.Click += new System.EventHandler(this.OkSimpleButton_Click);
            // 
            // ValorTextEdit
            // 
            this.ValorTextEdit.Location = new System.Drawing.Point(79, 91);
            this.ValorTextEdit.MenuManager = this.RibbonControl;
            this.ValorTextEdit.Name = "ValorTextEdit";
            this.ValorTextEdit.Size = new System.Drawing.Size(664, 20);
            this.ValorTextEdit.StyleController = this.layoutControl2;
            this.ValorTextEdit.TabIndex = 8;
            this.ValorTextEdit.ToolTip = resources.GetString("ValorTextEdit.ToolTip");
            this.ValorTextEdit.ToolTipController = this.AyudaDefaultToolTipController.DefaultController;
            this.ValorTextEdit.ToolTipIconType = DevExpress.Utils.ToolTipIconType.Information;
            this.ValorTextEdit.ToolTipTitle = "Información";
            // 
            // FieldComboBoxEdit
            // 
            this.FieldComboBoxEdit.Location = new System.Drawing.Point(235, 43);
            this.FieldComboBoxEdit.MenuManager = this.RibbonControl;
            this.FieldComboBoxEdit.Name = "FieldComboBoxEdit";
            this.FieldComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FieldComboBoxEdit.Size = new System.Drawing.Size(85, 20);
            this.FieldComboBoxEdit.StyleController = this.layoutControl2;
            this.FieldComboBoxEdit.TabIndex = 7;
            this.FieldComboBoxEdit.SelectedIndexChanged += new System.EventHandler(this.FieldComboBoxEdit_SelectedIndexChanged);
            // 
            // OperatorGridLookUpEdit
            // 
            this.OperatorGridLookUpEdit.Location = new System.Drawing.Point(391, 43);
            this.OperatorGridLookUpEdit.MenuManager = this.RibbonControl;
            this.OperatorGridLookUpEdit.Name = "OperatorGridLookUpEdit";
            this.OperatorGridLookUpEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.OperatorGridLookUpEdit.Properties.PopupView = this.gridLookUpEdit2View;
            this.OperatorGridLookUpEdit.Size = new System.Drawing.Size(352, 20);
            this.OperatorGridLookUpEdit.StyleController = this.layoutControl2;
            this.OperatorGridLookUpEdit.TabIndex = 5;
            this.OperatorGridLookUpEdit.EditValueChanged += new System.EventHandler(this.OperatorGridLookUpEdit_EditValueChanged);
            // 
            // gridLookUpEdit2View
            // 
            this.gridLookUpEdit2View.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus;
            this.gridLookUpEdit2View.Name = "gridLookUpEdit2View";
            this.gridLookUpEdit2View.OptionsSelection.EnableAppearanceFocusedCell = false;
            this.gridLookUpEdit2View.OptionsView.ShowGroupPanel = false;
            // 
            // ConditionalGridLookUpEdit
            // 
            this.ConditionalGridLookUpEdit.Location = new System.Drawing.Point(79, 43);
            this.ConditionalGridLookUpEdit.MenuManager = this.RibbonControl;
            this.ConditionalGridLookUpEdit.Name = "ConditionalGridLookUpEdit";
            this.ConditionalGridLookUpEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.ConditionalGridLookUpEdit.Properties.PopupView = this.gridLookUpEdit1View;
            this.ConditionalGridLookUpEdit.Size = new System.Drawing.Size(85, 20);
            this.ConditionalGridLookUpEdit.StyleController = this.layoutControl2;
            this.ConditionalGridLookUpEdit.TabIndex = 4;
            // 
            // gridLookUpEdit1View
            // 
            this.gridLookUpEdit1View.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus;
            this.gridLookUpEdit1View.Name = "gridLookUpEdit1View";
            this.gridLookUpEdit1View.OptionsSelection.EnableAppearanceFocusedCell = false;
            this.gridLookUpEdit1View.OptionsView.ShowGroupPanel = false;
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem2,
            this.layoutControlItem3,
            this.layoutControlItem5,
            this.ValorLayoutControlItem,
            this.layoutControlItem7,
            this.layoutControlItem8,
            this.emptySpaceItem2,
            this.MultiValorLayoutControlItem,
            this.layoutControlItem6,
            this.BooksLayoutControlItem,
            this.layoutControlItem11});
            this.layoutControlGroup1.Name = "Root";
            this.layoutControlGroup1.Size = new System.Drawing.Size(755, 170);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.AppearanceItemCaption.BackColor = System.Drawing.Color.Transparent;
            this.layoutControlItem2.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.layoutControlItem2.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            this.layoutControlItem2.AppearanceItemCaption.Options.UseBackColor = true;
            this.layoutControlItem2.AppearanceItemCaption.Options.UseFont = true;
            this.layoutControlItem2.AppearanceItemCaption.Options.UseForeColor = true;
            this.layoutControlItem2.Control = this.ConditionalGridLookUpEdit;
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 52);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(156, 24);
            this.layoutControlItem2.Text = "Condicional";
            this.layoutControlItem2.TextSize = new System.Drawing.Size(64, 13);
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.AppearanceItemCaption.BackColor = System.Drawing.Color.Transparent;
            this.layoutControlItem3.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.layoutControlItem3.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            this.layoutControlItem3.AppearanceItemCaption.Options.UseBackColor = true;
            this.layoutControlItem3.AppearanceItemCaption.Options.UseFont = true;
            this.layoutControlItem3.AppearanceItemCaption.Options.UseForeColor = true;
            this.layoutControlItem3.Control = this.OperatorGridLookUpEdit;
            this.layoutControlItem3.Location = new System.Drawing.Point(312, 52);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(423, 24);
            this.layoutControlItem3.Text = "Operador";
            this.layoutControlItem3.TextSize = new System.Drawing.Size(64, 13);
            // 
            // layoutControlItem5
            // 
            this.layoutControlItem5.AppearanceItemCaption.BackColor = System.Drawing.Color.Transparent;
            this.layoutControlItem5.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.layoutControlItem5.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            this.layoutControlItem5.AppearanceItemCaption.Options.UseBackColor = true;
            this.layoutControlItem5.AppearanceItemCaption.Options.UseFont = true;
            this.layoutControlItem5.AppearanceItemCaption.Options.UseForeColor = true;
            this.layoutControlItem5.Control = this.FieldComboBoxEdit;
            this.layoutControlItem5.Location = new System.Drawing.Point(156, 52);
            this.layoutControlItem5.Name = "layoutControlItem5";
            this.layoutControlItem5.Size = new System.Drawing.Size(156, 24);
            this.layoutControlItem5.Text = "Campo";
            this.layoutControlItem5.TextSize = new System.Drawing.Size(64, 13);
            // 
            // ValorLayoutControlItem
            // 
            this.ValorLayoutControlItem.AppearanceItemCaption.BackColor = System.Drawing.Color.Transparent;
            this.ValorLayoutControlItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.ValorLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            this.ValorLayoutControlItem.AppearanceItemCaption.Options.UseBackColor = true;
            this.ValorLayoutControlItem.AppearanceItemCaption.Options.UseFont = true;
            this.ValorLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = true;
            this.ValorLayoutControlItem.Control = this.ValorTextEdit;
            this.ValorLayoutControlItem.Location = new System.Drawing.Point(0, 100);
            this.ValorLayoutControlItem.Name = "ValorLayoutControlItem";
            this.ValorLayoutControlItem.Size = new System.Drawing.Size(735, 24);
            this.ValorLayoutControlItem.Text = "Valor";
            this.ValorLayoutControlItem.TextSize = new System.Drawing.Size(64, 13);
            // 
            // layoutControlItem7
            // 
            this.layoutControlItem7.Control = this.OkSimpleButton;
            this.layoutControlItem7.Location = new System.Drawing.Point(473, 124);
            this.layoutControlItem7.MaxSize = new System.Drawing.Size(127, 26);
            this.layoutControlItem7.MinSize = new System.Drawing.Size(127, 26);
            this.layoutControlItem7.Name = "layoutControlItem7";
            this.layoutControlItem7.Size = new System.Drawing.Size(127, 26);
            this.layoutControlItem7.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem7.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem7.TextVisible = false;
            // 
            // layoutControlItem8
            // 
            this.layoutControlItem8.Control = this.CancelSimpleButton;
            this.layoutControlItem8.Location = new System.Drawing.Point(600, 124);
            this.layoutControlItem8.MaxSize = new System.Drawing.Size(135, 26);
            this.layoutControlItem8.MinSize = new System.Drawing.Size(135, 26);
            this.layoutControlItem8.Name = "layoutControlItem8";
            this.layoutControlItem8.Size = new System.Drawing.Size(135, 26);
            this.layoutControlItem8.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem8.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem8.TextVisible = false;
            // 
            // emptySpaceItem2
            // 
            this.emptySpaceItem2.AllowHotTrack = false;
            this.emptySpaceItem2.Location = new System.Drawing.Point(236, 124);
            this.emptySpaceItem2.Name = "emptySpaceItem2";
            this.emptySpaceItem2.Size = new System.Drawing.Size(237, 26);
            this.emptySpaceItem2.TextSize = new System.Drawing.Size(0, 0);
            // 
            // MultiValorLayoutControlItem
            // 
            this.MultiValorLayoutControlItem.AppearanceItemCaption.BackColor = System.Drawing.Color.Transparent;
            this.MultiValorLayoutControlItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.MultiValorLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            this.MultiValorLayoutControlItem.AppearanceItemCaption.Options.UseBackColor = true;
            this.MultiValorLayoutControlItem.AppearanceItemCaption.Options.UseFont = true;
            this.MultiValorLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = true;
            this.MultiValorLayoutControlItem.Control = this.ValorButtonEdit;
            this.MultiValorLayoutControlItem.Location = new System.Drawing.Point(0, 76);
            this.MultiValorLayoutControlItem.Name = "MultiValorLayoutControlItem";
            this.MultiValorLayoutControlItem.Size = new System.Drawing.Size(735, 24);
            this.MultiValorLayoutControlItem.Text = "Valor";
            this.MultiValorLayoutControlItem.TextSize = new System.Drawing.Size(64, 13);
            this.MultiValorLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // layoutControlItem6
            // 
            this.layoutControlItem6.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.layoutControlItem6.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            this.layoutControlItem6.AppearanceItemCaption.Options.UseFont = true;
            this.layoutControlItem6.AppearanceItemCaption.Options.UseForeColor = true;
            this.layoutControlItem6.Control = this.TypeRadioGroup;
            this.layoutControlItem6.Location = new System.Drawing.Point(0, 24);
            this.layoutControlItem6.MaxSize = new System.Drawing.Size(0, 28);
            this.layoutControlItem6.MinSize = new System.Drawing.Size(118, 28);
            this.layoutControlItem6.Name = "layoutControlItem6";
            this.layoutControlItem6.Size = new System.Drawing.Size(735, 28);
            this.layoutControlItem6.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem6.Text = "Tipo";
            this.layoutControlItem6.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.UseParentOptions;
            this.layoutControlItem6.TextSize = new System.Drawing.Size(54, 10);
            this.layoutControlItem6.TextToControlDistance = 10;
            // 
            // BooksLayoutControlItem
            // 
            this.BooksLayoutControlItem.Control = this.BooksGridLookUpEdit;
            this.BooksLayoutControlItem.CustomizationFormText = "Book";
            this.BooksLayoutControlItem.Location = new System.Drawing.Point(0, 0);
            this.BooksLayoutControlItem.Name = "BooksLayoutControlItem";
            this.BooksLayoutControlItem.Size = new System.Drawing.Size(735, 24);
            this.BooksLayoutControlItem.Text = "Book";
            this.BooksLayoutControlItem.TextSize = new System.Drawing.Size(64, 13);
            // 
            // layoutControlItem11
            // 
            this.layoutControlItem11.Control = this.EstatuscheckEdit;
            this.layoutControlItem11.Location = new System.Drawing.Point(0, 124);
            this.layoutControlItem11.Name = "layoutControlItem11";
            this.layoutControlItem11.Size = new System.Drawing.Size(236, 26);
            this.layoutControlItem11.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem11.TextVisible = false;
            // 
            // DeleteSimpleButton
            // 
            this.DeleteSimpleButton.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("DeleteSimpleButton.ImageOptions.Image")));
            this.DeleteSimpleButton.Location = new System.Drawing.Point(750, 227);
            this.DeleteSimpleButton.Name = "DeleteSimpleButton";
            this.DeleteSimpleButton.Size = new System.Drawing.Size(38, 36);
            this.DeleteSimpleButton.StyleController = this.layoutControl1;
            this.DeleteSimpleButton.TabIndex = 13;
            this.DeleteSimpleButton.Click += new System.EventHandler(this.DeleteSimpleButton_Click);
            // 
            // AddSimpleButton
            // 
            this.AddSimpleButton.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("AddSimpleButton.ImageOptions.Image")));
            this.AddSimpleButton.Location = new System.Drawing.Point(750, 187);
            this.AddSimpleButton.Name = "AddSimpleButton";
            this.AddSimpleButton.Size = new System.Drawing.Size(38, 36);
            this.AddSimpleButton.StyleController = this.layoutControl1;
            this.AddSimpleButton.TabIndex = 12;
            this.AddSimpleButton.Click += new System.EventHandler(this.AddSimpleButton_Click);
            // 
            // ExceptionsGridControl
            // 
            this.ExceptionsGridControl.Location = new System.Drawing.Point(12, 187);
            this.ExceptionsGridControl.MainView = this.ExceptionsGridView;
            this.ExceptionsGridControl.MenuManager = this.RibbonControl;
            this.ExceptionsGridControl.Name = "ExceptionsGridControl";
            this.ExceptionsGridControl.Size = new System.Drawing.Size(734, 239);
            this.ExceptionsGridControl.TabIndex = 11;
            this.ExceptionsGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.ExceptionsGridView});
            // 
            // ExceptionsGridView
            // 
            this.ExceptionsGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.ConditionalGridColumn,
            this.FieldgridColumn,
            this.OperatorGridColumn,
            this.ValueGridColumn,
            this.SectionGridColumn,
            this.SQLgridColumn,
            this.BookNamegridColumn,
            this.EstatusGridColumn});
            this.ExceptionsGridView.GridControl = this.ExceptionsGridControl;
            this.ExceptionsGridView.Name = "ExceptionsGridView";
            this.ExceptionsGridView.OptionsBehavior.ReadOnly = true;
            this.ExceptionsGridView.OptionsView.ShowGroupPanel = false;
            this.ExceptionsGridView.OptionsView.ShowViewCaption = true;
            this.ExceptionsGridView.ViewCaption = "Condiciones";
            // 
            // ConditionalGridColumn
            // 
            this.ConditionalGridColumn.Caption = "Condicional";
            this.ConditionalGridColumn.FieldName = "Condicional";
            this.ConditionalGridColumn.Name = "ConditionalGridColumn";
            this.ConditionalGridColumn.Visible = true;
            this.ConditionalGridColumn.VisibleIndex = 0;
            // 
            // FieldgridColumn
            // 
            this.FieldgridColumn.Caption = "Campo";
            this.FieldgridColumn.FieldName = "Campo";
            this.FieldgridColumn.Name = "FieldgridColumn";
            this.FieldgridColumn.Visible = true;
            this.FieldgridColumn.VisibleIndex = 1;
            // 
            // OperatorGridColumn
            // 
            this.OperatorGridColumn.Caption = "Operador";
            this.OperatorGridColumn.FieldName = "Operador";
            this.OperatorGridColumn.Name = "OperatorGridColumn";
            this.OperatorGridColumn.Visible = true;
            this.OperatorGridColumn.VisibleIndex = 2;
            // 
            // ValueGridColumn
            // 
            this.ValueGridColumn.Caption = "Valor";
            this.ValueGridColumn.FieldName = "Valor";
            this.ValueGridColumn.Name = "ValueGridColumn";
            this.ValueGridColumn.Visible = true;
            this.ValueGridColumn.VisibleIndex = 3;
            // 
            // SectionGridColumn
            // 
            this.SectionGridColumn.Caption = "Sección";
            this.SectionGridColumn.FieldName = "Seccion";
            this.SectionGridColumn.Name = "SectionGridColumn";
            // 
            // SQLgridColumn
            // 
            this.SQLgridColumn.Caption = "SQL";
            this.SQLgridColumn.FieldName = "SQL";
            this.SQLgridColumn.Name = "SQLgridColumn";
            // 
            // BookNamegridColumn
            // 
            this.BookNamegridColumn.Caption = "Book";
            this.BookNamegridColumn.FieldName = "BookName";
            this.BookNamegridColumn.Name = "BookNamegridColumn";
            this.BookNamegridColumn.Visible = true;
            this.BookNamegridColumn.VisibleIndex = 4;
            // 
            // Root
            // 
            this.Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.Root.GroupBordersVisible = false;
            this.Root.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.NewLayoutControlItem,
            this.layoutControlItem4,
            this.emptySpaceItem4,
            this.layoutControlItem9,
            this.layoutControlItem10,
            this.layoutControlItem1});
            this.Root.Name = "Root";
            this.Root.Size = new System.Drawing.Size(800, 438);
            this.Root.TextVisible = false;
            // 
            // NewLayoutControlItem
            // 
            this.NewLayoutControlItem.Control = this.groupControl1;
            this.NewLayoutControlItem.Location = new System.Drawing.Point(0, 0);
            this.NewLayoutControlItem.MaxSize = new System.Drawing.Size(0, 175);
            this.NewLayoutControlItem.MinSize = new System.Drawing.Size(391, 175);
            this.NewLayoutControlItem.Name = "NewLayoutControlItem";
            this.NewLayoutControlItem.Size = new System.Drawing.Size(780, 175);
            this.NewLayoutControlItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.NewLayoutControlItem.TextSize = new System.Drawing.Size(0, 0);
            this.NewLayoutControlItem.TextVisible = false;
            this.NewLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.Control = this.ExceptionsGridControl;
            this.layoutControlItem4.Location = new System.Drawing.Point(0, 175);
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Size = new System.Drawing.Size(738, 243);
            this.layoutControlItem4.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem4.TextVisible = false;
            // 
            // emptySpaceItem4
            // 
            this.emptySpaceItem4.AllowHotTrack = false;
            this.emptySpaceItem4.Location = new System.Drawing.Point(738, 295);
            this.emptySpaceItem4.Name = "emptySpaceItem4";
            this.emptySpaceItem4.Size = new System.Drawing.Size(42, 123);
            this.emptySpaceItem4.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlItem9
            // 
            this.layoutControlItem9.Control = this.AddSimpleButton;
            this.layoutControlItem9.Location = new System.Drawing.Point(738, 175);
            this.layoutControlItem9.MaxSize = new System.Drawing.Size(42, 40);
            this.layoutControlItem9.MinSize = new System.Drawing.Size(42, 40);
            this.layoutControlItem9.Name = "layoutControlItem9";
            this.layoutControlItem9.Size = new System.Drawing.Size(42, 40);
            this.layoutControlItem9.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem9.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem9.TextVisible = false;
            // 
            // layoutControlItem10
            // 
            this.layoutControlItem10.Control = this.DeleteSimpleButton;
            this.layoutControlItem10.Location = new System.Drawing.Point(738, 215);
            this.layoutControlItem10.MaxSize = new System.Drawing.Size(42, 40);
            this.layoutControlItem10.MinSize = new System.Drawing.Size(42, 40);
            this.layoutControlItem10.Name = "layoutControlItem10";
            this.layoutControlItem10.Size = new System.Drawing.Size(42, 40);
            this.layoutControlItem10.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem10.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem10.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.EditSimpleButton;
            this.layoutControlItem1.Location = new System.Drawing.Point(738, 255);
            this.layoutControlItem1.MaxSize = new System.Drawing.Size(42, 40);
            this.layoutControlItem1.MinSize = new System.Drawing.Size(42, 40);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(42, 40);
            this.layoutControlItem1.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "General";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.SaveBarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "General";
            // 
            // SaveBarButtonItem
            // 
            this.SaveBarButtonItem.Caption = "Guardar";
            this.SaveBarButtonItem.Id = 9;
            this.SaveBarButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("SaveBarButtonItem.ImageOptions.Image")));
            this.SaveBarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("SaveBarButtonItem.ImageOptions.LargeImage")));
            this.SaveBarButtonItem.Name = "SaveBarButtonItem";
            this.SaveBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.SaveBarButtonItem_ItemClick);
            // 
            // EstatusGridColumn
            // 
            this.EstatusGridColumn.Caption = "Estatus";
            this.EstatusGridColumn.FieldName = "Estatus";
            this.EstatusGridColumn.Name = "EstatusGridColumn";
            this.EstatusGridColumn.Visible = true;
            this.EstatusGridColumn.VisibleIndex = 5;
            // 
            // xERP170010
            // 
            this.AyudaDefaultToolTipController.SetAllowHtmlText(this, DevExpress.Utils.DefaultBoolean.Default);
            this.defaultToolTipController1.SetAllowHtmlText(this, DevExpress.Utils.DefaultBoolean.Default);
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(800, 599);
            this.Name = "xERP170010";
            this.Text = "Condiciones";
            this.Load += new System.EventHandler(this.xERP170010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).EndInit();
            this.groupControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl2)).EndInit();
            this.layoutControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.EstatuscheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.BooksGridLookUpEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TypeRadioGroup.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ValorButtonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ValorTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FieldComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.OperatorGridLookUpEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridLookUpEdit2View)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ConditionalGridLookUpEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridLookUpEdit1View)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ValorLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem7)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem8)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MultiValorLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.BooksLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem11)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ExceptionsGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ExceptionsGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Root)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.NewLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem9)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem10)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup Root;
        private DevExpress.XtraBars.BarButtonItem SaveBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraEditors.GroupControl groupControl1;
        private DevExpress.XtraLayout.LayoutControl layoutControl2;
        private DevExpress.XtraEditors.SimpleButton CancelSimpleButton;
        private DevExpress.XtraEditors.SimpleButton OkSimpleButton;
        private DevExpress.XtraEditors.TextEdit ValorTextEdit;
        private DevExpress.XtraEditors.ComboBoxEdit FieldComboBoxEdit;
        private DevExpress.XtraEditors.GridLookUpEdit OperatorGridLookUpEdit;
        private DevExpress.XtraGrid.Views.Grid.GridView gridLookUpEdit2View;
        private DevExpress.XtraEditors.GridLookUpEdit ConditionalGridLookUpEdit;
        private DevExpress.XtraGrid.Views.Grid.GridView gridLookUpEdit1View;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem5;
        private DevExpress.XtraLayout.LayoutControlItem ValorLayoutControlItem;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem7;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem8;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem2;
        private DevExpress.XtraLayout.LayoutControlItem NewLayoutControlItem;
        private DevExpress.XtraEditors.SimpleButton DeleteSimpleButton;
        private DevExpress.XtraEditors.SimpleButton AddSimpleButton;
        private DevExpress.XtraGrid.GridControl ExceptionsGridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView ExceptionsGridView;
        private DevExpress.XtraGrid.Columns.GridColumn ConditionalGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FieldgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn OperatorGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ValueGridColumn;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem4;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem9;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem10;
        private DevExpress.XtraEditors.SimpleButton EditSimpleButton;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraEditors.ButtonEdit ValorButtonEdit;
        private DevExpress.XtraLayout.LayoutControlItem MultiValorLayoutControlItem;
        private DevExpress.Utils.DefaultToolTipController AyudaDefaultToolTipController;
        private DevExpress.XtraEditors.RadioGroup TypeRadioGroup;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem6;
        private DevExpress.XtraGrid.Columns.GridColumn SectionGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SQLgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn BookNamegridColumn;
        private DevExpress.Utils.DefaultToolTipController defaultToolTipController1;
        private DevExpress.XtraEditors.GridLookUpEdit BooksGridLookUpEdit;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private DevExpress.XtraLayout.LayoutControlItem BooksLayoutControlItem;
        private DevExpress.XtraGrid.Columns.GridColumn BookGridColumn;
        private DevExpress.XtraEditors.CheckEdit EstatuscheckEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem11;
        private DevExpress.XtraGrid.Columns.GridColumn EstatusGridColumn;
    }
}
