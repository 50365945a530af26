namespace AuditaNET.Forms.SATProcess
{
    partial class xANC700010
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC700010));
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.EmpresaLabelControl = new DevExpress.XtraEditors.LabelControl();
            this.panel1 = new System.Windows.Forms.Panel();
            this.layoutControl5 = new DevExpress.XtraLayout.LayoutControl();
            this.label5 = new System.Windows.Forms.Label();
            this.Descargadoslabel = new System.Windows.Forms.Label();
            this.Importadoslabel = new System.Windows.Forms.Label();
            this.EncontradosLabel = new System.Windows.Forms.Label();
            this.StepsProgressBarControl = new DevExpress.XtraEditors.ProgressBarControl();
            this.PanelProcessLayoutControlGroup = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem16 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem19 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem18 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem17 = new DevExpress.XtraLayout.LayoutControlItem();
            this.DownLoadLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.navigationPane1 = new DevExpress.XtraBars.Navigation.NavigationPane();
            this.SearchNavigationPage = new DevExpress.XtraBars.Navigation.NavigationPage();
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.TipoRadioGroup = new DevExpress.XtraEditors.RadioGroup();
            this.NoFoliogroupControl = new DevExpress.XtraEditors.GroupControl();
            this.NoFolioTextEdit = new DevExpress.XtraEditors.TextEdit();
            this.CriterioGroupControl = new DevExpress.XtraEditors.GroupControl();
            this.layoutControl4 = new DevExpress.XtraLayout.LayoutControl();
            this.TipoArchivoscheckedComboBoxEdit = new DevExpress.XtraEditors.CheckedComboBoxEdit();
            this.AnioComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.TipoEnvioComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.MesInicialComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.EstatusComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.MotivoComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.MesFinalComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.layoutControlGroup4 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem6 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem7 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem8 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem10 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem11 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem12 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.SearchBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.EstatusLabelControl = new DevExpress.XtraEditors.LabelControl();
            this.EstatusLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl5)).BeginInit();
            this.layoutControl5.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.StepsProgressBarControl.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PanelProcessLayoutControlGroup)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem16)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem19)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem18)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem17)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DownLoadLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.navigationPane1)).BeginInit();
            this.navigationPane1.SuspendLayout();
            this.SearchNavigationPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.TipoRadioGroup.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.NoFoliogroupControl)).BeginInit();
            this.NoFoliogroupControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.NoFolioTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.CriterioGroupControl)).BeginInit();
            this.CriterioGroupControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl4)).BeginInit();
            this.layoutControl4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.TipoArchivoscheckedComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoEnvioComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MesInicialComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EstatusComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MotivoComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MesFinalComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem7)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem8)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem10)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem11)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem12)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EstatusLayoutControlItem)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.SearchBarButtonItem});
            this.RibbonControl.MaxItemId = 10;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.Size = new System.Drawing.Size(778, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(778, 429);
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
            this.layoutControl1.Controls.Add(this.EmpresaLabelControl);
            this.layoutControl1.Controls.Add(this.panel1);
            this.layoutControl1.Controls.Add(this.navigationPane1);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(778, 429);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // EmpresaLabelControl
            // 
            this.EmpresaLabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.EmpresaLabelControl.Appearance.Options.UseFont = true;
            this.EmpresaLabelControl.Location = new System.Drawing.Point(2, 2);
            this.EmpresaLabelControl.Margin = new System.Windows.Forms.Padding(10, 3, 3, 3);
            this.EmpresaLabelControl.Name = "EmpresaLabelControl";
            this.EmpresaLabelControl.Padding = new System.Windows.Forms.Padding(50, 0, 0, 0);
            this.EmpresaLabelControl.Size = new System.Drawing.Size(309, 16);
            this.EmpresaLabelControl.StyleController = this.layoutControl1;
            this.EmpresaLabelControl.TabIndex = 5;
            this.EmpresaLabelControl.Text = "Datos de la Empresa: RFC - Razon Social";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.layoutControl5);
            this.panel1.Location = new System.Drawing.Point(2, 319);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(774, 108);
            this.panel1.TabIndex = 2;
            // 
            // layoutControl5
            // 
            this.layoutControl5.Controls.Add(this.EstatusLabelControl);
            this.layoutControl5.Controls.Add(this.label5);
            this.layoutControl5.Controls.Add(this.Descargadoslabel);
            this.layoutControl5.Controls.Add(this.Importadoslabel);
            this.layoutControl5.Controls.Add(this.EncontradosLabel);
            this.layoutControl5.Controls.Add(this.StepsProgressBarControl);
            this.layoutControl5.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl5.Location = new System.Drawing.Point(0, 0);
            this.layoutControl5.Name = "layoutControl5";
            this.layoutControl5.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl5.Root = this.PanelProcessLayoutControlGroup;
            this.layoutControl5.Size = new System.Drawing.Size(774, 108);
            this.layoutControl5.TabIndex = 0;
            this.layoutControl5.Text = "layoutControl5";
            // 
            // label5
            // 
            this.label5.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(1)), true);
            this.label5.Location = new System.Drawing.Point(12, 7);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(750, 20);
            this.label5.TabIndex = 9;
            this.label5.Text = "Archivos";
            // 
            // Descargadoslabel
            // 
            this.Descargadoslabel.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(1)), true);
            this.Descargadoslabel.Location = new System.Drawing.Point(187, 31);
            this.Descargadoslabel.Name = "Descargadoslabel";
            this.Descargadoslabel.Size = new System.Drawing.Size(175, 26);
            this.Descargadoslabel.TabIndex = 8;
            this.Descargadoslabel.Text = "Descargados: 0";
            // 
            // Importadoslabel
            // 
            this.Importadoslabel.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(1)), true);
            this.Importadoslabel.Location = new System.Drawing.Point(366, 31);
            this.Importadoslabel.Name = "Importadoslabel";
            this.Importadoslabel.Size = new System.Drawing.Size(396, 26);
            this.Importadoslabel.TabIndex = 7;
            this.Importadoslabel.Text = "Importados: 0";
            // 
            // EncontradosLabel
            // 
            this.EncontradosLabel.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(1)), true);
            this.EncontradosLabel.Location = new System.Drawing.Point(12, 31);
            this.EncontradosLabel.Name = "EncontradosLabel";
            this.EncontradosLabel.Size = new System.Drawing.Size(171, 26);
            this.EncontradosLabel.TabIndex = 6;
            this.EncontradosLabel.Text = "Encontrados: 0";
            // 
            // StepsProgressBarControl
            // 
            this.StepsProgressBarControl.Location = new System.Drawing.Point(12, 61);
            this.StepsProgressBarControl.MenuManager = this.RibbonControl;
            this.StepsProgressBarControl.Name = "StepsProgressBarControl";
            this.StepsProgressBarControl.Properties.Step = 0;
            this.StepsProgressBarControl.Size = new System.Drawing.Size(750, 18);
            this.StepsProgressBarControl.StyleController = this.layoutControl5;
            this.StepsProgressBarControl.TabIndex = 4;
            this.StepsProgressBarControl.EditValueChanged += new System.EventHandler(this.StepsProgressBarControl_EditValueChanged);
            // 
            // PanelProcessLayoutControlGroup
            // 
            this.PanelProcessLayoutControlGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.PanelProcessLayoutControlGroup.GroupBordersVisible = false;
            this.PanelProcessLayoutControlGroup.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem16,
            this.layoutControlItem19,
            this.layoutControlItem18,
            this.layoutControlItem17,
            this.DownLoadLayoutControlItem,
            this.EstatusLayoutControlItem});
            this.PanelProcessLayoutControlGroup.Name = "PanelProcessLayoutControlGroup";
            this.PanelProcessLayoutControlGroup.Padding = new DevExpress.XtraLayout.Utils.Padding(10, 10, 5, 10);
            this.PanelProcessLayoutControlGroup.Size = new System.Drawing.Size(774, 108);
            this.PanelProcessLayoutControlGroup.TextVisible = false;
            this.PanelProcessLayoutControlGroup.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // layoutControlItem16
            // 
            this.layoutControlItem16.Control = this.EncontradosLabel;
            this.layoutControlItem16.Location = new System.Drawing.Point(0, 24);
            this.layoutControlItem16.Name = "layoutControlItem16";
            this.layoutControlItem16.Size = new System.Drawing.Size(175, 30);
            this.layoutControlItem16.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem16.TextVisible = false;
            // 
            // layoutControlItem19
            // 
            this.layoutControlItem19.Control = this.label5;
            this.layoutControlItem19.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem19.Name = "layoutControlItem19";
            this.layoutControlItem19.Size = new System.Drawing.Size(754, 24);
            this.layoutControlItem19.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem19.TextVisible = false;
            // 
            // layoutControlItem18
            // 
            this.layoutControlItem18.Control = this.Descargadoslabel;
            this.layoutControlItem18.Location = new System.Drawing.Point(175, 24);
            this.layoutControlItem18.Name = "layoutControlItem18";
            this.layoutControlItem18.Size = new System.Drawing.Size(179, 30);
            this.layoutControlItem18.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem18.TextVisible = false;
            // 
            // layoutControlItem17
            // 
            this.layoutControlItem17.Control = this.Importadoslabel;
            this.layoutControlItem17.Location = new System.Drawing.Point(354, 24);
            this.layoutControlItem17.Name = "layoutControlItem17";
            this.layoutControlItem17.Size = new System.Drawing.Size(400, 30);
            this.layoutControlItem17.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem17.TextVisible = false;
            // 
            // DownLoadLayoutControlItem
            // 
            this.DownLoadLayoutControlItem.Control = this.StepsProgressBarControl;
            this.DownLoadLayoutControlItem.Location = new System.Drawing.Point(0, 54);
            this.DownLoadLayoutControlItem.Name = "DownLoadLayoutControlItem";
            this.DownLoadLayoutControlItem.Size = new System.Drawing.Size(754, 22);
            this.DownLoadLayoutControlItem.TextSize = new System.Drawing.Size(0, 0);
            this.DownLoadLayoutControlItem.TextVisible = false;
            // 
            // navigationPane1
            // 
            this.navigationPane1.Controls.Add(this.SearchNavigationPage);
            this.navigationPane1.Location = new System.Drawing.Point(2, 22);
            this.navigationPane1.Name = "navigationPane1";
            this.navigationPane1.Pages.AddRange(new DevExpress.XtraBars.Navigation.NavigationPageBase[] {
            this.SearchNavigationPage});
            this.navigationPane1.RegularSize = new System.Drawing.Size(774, 293);
            this.navigationPane1.SelectedPage = this.SearchNavigationPage;
            this.navigationPane1.Size = new System.Drawing.Size(774, 293);
            this.navigationPane1.TabIndex = 4;
            this.navigationPane1.Text = "Básico";
            // 
            // SearchNavigationPage
            // 
            this.SearchNavigationPage.Caption = "Básico";
            this.SearchNavigationPage.Controls.Add(this.labelControl1);
            this.SearchNavigationPage.Controls.Add(this.TipoRadioGroup);
            this.SearchNavigationPage.Controls.Add(this.NoFoliogroupControl);
            this.SearchNavigationPage.Controls.Add(this.CriterioGroupControl);
            this.SearchNavigationPage.Name = "SearchNavigationPage";
            this.SearchNavigationPage.Size = new System.Drawing.Size(710, 233);
            // 
            // labelControl1
            // 
            this.labelControl1.Location = new System.Drawing.Point(5, 13);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(85, 13);
            this.labelControl1.TabIndex = 20;
            this.labelControl1.Text = "Tipo de busqueda";
            // 
            // TipoRadioGroup
            // 
            this.TipoRadioGroup.EditValue = "1";
            this.TipoRadioGroup.Location = new System.Drawing.Point(99, 5);
            this.TipoRadioGroup.MenuManager = this.RibbonControl;
            this.TipoRadioGroup.Name = "TipoRadioGroup";
            this.TipoRadioGroup.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.TipoRadioGroup.Properties.Appearance.Options.UseBackColor = true;
            this.TipoRadioGroup.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.TipoRadioGroup.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem("1", "Criterio"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem("0", "Folio")});
            this.TipoRadioGroup.Size = new System.Drawing.Size(150, 30);
            this.TipoRadioGroup.TabIndex = 2;
            this.TipoRadioGroup.SelectedIndexChanged += new System.EventHandler(this.TipoRadioGroup_SelectedIndexChanged_1);
            // 
            // NoFoliogroupControl
            // 
            this.NoFoliogroupControl.Controls.Add(this.NoFolioTextEdit);
            this.NoFoliogroupControl.Enabled = false;
            this.NoFoliogroupControl.Location = new System.Drawing.Point(1, 182);
            this.NoFoliogroupControl.Name = "NoFoliogroupControl";
            this.NoFoliogroupControl.Size = new System.Drawing.Size(706, 49);
            this.NoFoliogroupControl.TabIndex = 1;
            this.NoFoliogroupControl.Text = "Folio";
            // 
            // NoFolioTextEdit
            // 
            this.NoFolioTextEdit.Location = new System.Drawing.Point(12, 24);
            this.NoFolioTextEdit.Name = "NoFolioTextEdit";
            this.NoFolioTextEdit.Size = new System.Drawing.Size(680, 20);
            this.NoFolioTextEdit.TabIndex = 6;
            this.NoFolioTextEdit.EditValueChanged += new System.EventHandler(this.NoFolioTextEdit_EditValueChanged);
            // 
            // CriterioGroupControl
            // 
            this.CriterioGroupControl.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.CriterioGroupControl.Controls.Add(this.layoutControl4);
            this.CriterioGroupControl.Location = new System.Drawing.Point(3, 41);
            this.CriterioGroupControl.Name = "CriterioGroupControl";
            this.CriterioGroupControl.Size = new System.Drawing.Size(706, 138);
            this.CriterioGroupControl.TabIndex = 19;
            this.CriterioGroupControl.Text = "Periodo Fiscal";
            // 
            // layoutControl4
            // 
            this.layoutControl4.Controls.Add(this.TipoArchivoscheckedComboBoxEdit);
            this.layoutControl4.Controls.Add(this.AnioComboBoxEdit);
            this.layoutControl4.Controls.Add(this.TipoEnvioComboBoxEdit);
            this.layoutControl4.Controls.Add(this.MesInicialComboBoxEdit);
            this.layoutControl4.Controls.Add(this.EstatusComboBoxEdit);
            this.layoutControl4.Controls.Add(this.MotivoComboBoxEdit);
            this.layoutControl4.Controls.Add(this.MesFinalComboBoxEdit);
            this.layoutControl4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl4.Location = new System.Drawing.Point(2, 20);
            this.layoutControl4.Name = "layoutControl4";
            this.layoutControl4.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(606, 54, 650, 400);
            this.layoutControl4.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl4.Root = this.layoutControlGroup4;
            this.layoutControl4.Size = new System.Drawing.Size(702, 116);
            this.layoutControl4.TabIndex = 0;
            this.layoutControl4.Text = "layoutControl4";
            // 
            // TipoArchivoscheckedComboBoxEdit
            // 
            this.TipoArchivoscheckedComboBoxEdit.Location = new System.Drawing.Point(435, 60);
            this.TipoArchivoscheckedComboBoxEdit.MenuManager = this.RibbonControl;
            this.TipoArchivoscheckedComboBoxEdit.Name = "TipoArchivoscheckedComboBoxEdit";
            this.TipoArchivoscheckedComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.TipoArchivoscheckedComboBoxEdit.Size = new System.Drawing.Size(255, 20);
            this.TipoArchivoscheckedComboBoxEdit.StyleController = this.layoutControl4;
            this.TipoArchivoscheckedComboBoxEdit.TabIndex = 16;
            // 
            // AnioComboBoxEdit
            // 
            this.AnioComboBoxEdit.Location = new System.Drawing.Point(94, 12);
            this.AnioComboBoxEdit.Name = "AnioComboBoxEdit";
            this.AnioComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.AnioComboBoxEdit.Size = new System.Drawing.Size(596, 20);
            this.AnioComboBoxEdit.StyleController = this.layoutControl4;
            this.AnioComboBoxEdit.TabIndex = 6;
            // 
            // TipoEnvioComboBoxEdit
            // 
            this.TipoEnvioComboBoxEdit.Enabled = false;
            this.TipoEnvioComboBoxEdit.Location = new System.Drawing.Point(435, 84);
            this.TipoEnvioComboBoxEdit.Name = "TipoEnvioComboBoxEdit";
            this.TipoEnvioComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.TipoEnvioComboBoxEdit.Size = new System.Drawing.Size(255, 20);
            this.TipoEnvioComboBoxEdit.StyleController = this.layoutControl4;
            this.TipoEnvioComboBoxEdit.TabIndex = 15;
            // 
            // MesInicialComboBoxEdit
            // 
            this.MesInicialComboBoxEdit.Location = new System.Drawing.Point(94, 36);
            this.MesInicialComboBoxEdit.Name = "MesInicialComboBoxEdit";
            this.MesInicialComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.MesInicialComboBoxEdit.Size = new System.Drawing.Size(255, 20);
            this.MesInicialComboBoxEdit.StyleController = this.layoutControl4;
            this.MesInicialComboBoxEdit.TabIndex = 10;
            // 
            // EstatusComboBoxEdit
            // 
            this.EstatusComboBoxEdit.Location = new System.Drawing.Point(94, 84);
            this.EstatusComboBoxEdit.Name = "EstatusComboBoxEdit";
            this.EstatusComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.EstatusComboBoxEdit.Size = new System.Drawing.Size(255, 20);
            this.EstatusComboBoxEdit.StyleController = this.layoutControl4;
            this.EstatusComboBoxEdit.TabIndex = 14;
            // 
            // MotivoComboBoxEdit
            // 
            this.MotivoComboBoxEdit.Location = new System.Drawing.Point(94, 60);
            this.MotivoComboBoxEdit.Name = "MotivoComboBoxEdit";
            this.MotivoComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.MotivoComboBoxEdit.Size = new System.Drawing.Size(255, 20);
            this.MotivoComboBoxEdit.StyleController = this.layoutControl4;
            this.MotivoComboBoxEdit.TabIndex = 12;
            // 
            // MesFinalComboBoxEdit
            // 
            this.MesFinalComboBoxEdit.Location = new System.Drawing.Point(435, 36);
            this.MesFinalComboBoxEdit.Name = "MesFinalComboBoxEdit";
            this.MesFinalComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.MesFinalComboBoxEdit.Size = new System.Drawing.Size(255, 20);
            this.MesFinalComboBoxEdit.StyleController = this.layoutControl4;
            this.MesFinalComboBoxEdit.TabIndex = 11;
            // 
            // layoutControlGroup4
            // 
            this.layoutControlGroup4.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup4.GroupBordersVisible = false;
            this.layoutControlGroup4.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem6,
            this.layoutControlItem7,
            this.layoutControlItem8,
            this.layoutControlItem10,
            this.layoutControlItem11,
            this.layoutControlItem12,
            this.layoutControlItem3});
            this.layoutControlGroup4.Name = "Root";
            this.layoutControlGroup4.Size = new System.Drawing.Size(702, 116);
            this.layoutControlGroup4.TextVisible = false;
            // 
            // layoutControlItem6
            // 
            this.layoutControlItem6.Control = this.AnioComboBoxEdit;
            this.layoutControlItem6.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem6.Name = "layoutControlItem3";
            this.layoutControlItem6.Size = new System.Drawing.Size(682, 24);
            this.layoutControlItem6.Text = "Año";
            this.layoutControlItem6.TextSize = new System.Drawing.Size(79, 13);
            // 
            // layoutControlItem7
            // 
            this.layoutControlItem7.Control = this.MesInicialComboBoxEdit;
            this.layoutControlItem7.Location = new System.Drawing.Point(0, 24);
            this.layoutControlItem7.Name = "layoutControlItem6";
            this.layoutControlItem7.Size = new System.Drawing.Size(341, 24);
            this.layoutControlItem7.Text = "Mes Inicial";
            this.layoutControlItem7.TextSize = new System.Drawing.Size(79, 13);
            // 
            // layoutControlItem8
            // 
            this.layoutControlItem8.Control = this.MesFinalComboBoxEdit;
            this.layoutControlItem8.Location = new System.Drawing.Point(341, 24);
            this.layoutControlItem8.Name = "layoutControlItem7";
            this.layoutControlItem8.Size = new System.Drawing.Size(341, 24);
            this.layoutControlItem8.Text = "Mes Final";
            this.layoutControlItem8.TextSize = new System.Drawing.Size(79, 13);
            // 
            // layoutControlItem10
            // 
            this.layoutControlItem10.Control = this.MotivoComboBoxEdit;
            this.layoutControlItem10.Location = new System.Drawing.Point(0, 48);
            this.layoutControlItem10.Name = "layoutControlItem8";
            this.layoutControlItem10.Size = new System.Drawing.Size(341, 24);
            this.layoutControlItem10.Text = "Motivo";
            this.layoutControlItem10.TextSize = new System.Drawing.Size(79, 13);
            // 
            // layoutControlItem11
            // 
            this.layoutControlItem11.Control = this.EstatusComboBoxEdit;
            this.layoutControlItem11.Location = new System.Drawing.Point(0, 72);
            this.layoutControlItem11.Name = "layoutControlItem10";
            this.layoutControlItem11.Size = new System.Drawing.Size(341, 24);
            this.layoutControlItem11.Text = "Estatus";
            this.layoutControlItem11.TextLocation = DevExpress.Utils.Locations.Left;
            this.layoutControlItem11.TextSize = new System.Drawing.Size(79, 13);
            // 
            // layoutControlItem12
            // 
            this.layoutControlItem12.Control = this.TipoEnvioComboBoxEdit;
            this.layoutControlItem12.Location = new System.Drawing.Point(341, 72);
            this.layoutControlItem12.Name = "layoutControlItem11";
            this.layoutControlItem12.Size = new System.Drawing.Size(341, 24);
            this.layoutControlItem12.Text = "Tipo de Envío";
            this.layoutControlItem12.TextSize = new System.Drawing.Size(79, 13);
            this.layoutControlItem12.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.TipoArchivoscheckedComboBoxEdit;
            this.layoutControlItem3.Location = new System.Drawing.Point(341, 48);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(341, 24);
            this.layoutControlItem3.Text = "Tipo de Archivos";
            this.layoutControlItem3.TextSize = new System.Drawing.Size(79, 13);
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1,
            this.layoutControlItem2,
            this.layoutControlItem4});
            this.layoutControlGroup1.Name = "layoutControlGroup1";
            this.layoutControlGroup1.Padding = new DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0);
            this.layoutControlGroup1.Size = new System.Drawing.Size(778, 429);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.navigationPane1;
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 20);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(778, 297);
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.panel1;
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 317);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(778, 112);
            this.layoutControlItem2.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem2.TextVisible = false;
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.Control = this.EmpresaLabelControl;
            this.layoutControlItem4.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Size = new System.Drawing.Size(778, 20);
            this.layoutControlItem4.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem4.TextVisible = false;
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
            this.ribbonPageGroup1.ItemLinks.Add(this.SearchBarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Proceso";
            // 
            // SearchBarButtonItem
            // 
            this.SearchBarButtonItem.Caption = "Iniciar";
            this.SearchBarButtonItem.Id = 9;
            this.SearchBarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.StartProcess;
            this.SearchBarButtonItem.Name = "SearchBarButtonItem";
            this.SearchBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.SearchBarButtonItem_ItemClick);
            // 
            // EstatusLabelControl
            // 
            this.EstatusLabelControl.Location = new System.Drawing.Point(12, 83);
            this.EstatusLabelControl.Name = "EstatusLabelControl";
            this.EstatusLabelControl.Size = new System.Drawing.Size(750, 13);
            this.EstatusLabelControl.StyleController = this.layoutControl5;
            this.EstatusLabelControl.TabIndex = 10;
            // 
            // EstatusLayoutControlItem
            // 
            this.EstatusLayoutControlItem.Control = this.EstatusLabelControl;
            this.EstatusLayoutControlItem.Location = new System.Drawing.Point(0, 76);
            this.EstatusLayoutControlItem.Name = "EstatusLayoutControlItem";
            this.EstatusLayoutControlItem.Size = new System.Drawing.Size(754, 17);
            this.EstatusLayoutControlItem.TextSize = new System.Drawing.Size(0, 0);
            this.EstatusLayoutControlItem.TextVisible = false;
            // 
            // xANC700010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(778, 590);
            this.DescripcionFormulario = "Permite la descarga de los archivos de la contabilidad Electrónica que se le proporciona al SAT";
            this.FechaCreacionFormulario = new System.DateTime(2020, 9, 25, 0, 0, 0, 0);
            this.KeyPreview = true;
            this.Name = "xANC700010";
            this.ProgramadorAutor = "Ing. Carlos Ramírez Soto";
            this.Text = "Descarga de Contabilidad Electónica";
            this.Load += new System.EventHandler(this.xANC700010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl5)).EndInit();
            this.layoutControl5.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.StepsProgressBarControl.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PanelProcessLayoutControlGroup)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem16)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem19)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem18)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem17)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DownLoadLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.navigationPane1)).EndInit();
            this.navigationPane1.ResumeLayout(false);
            this.SearchNavigationPage.ResumeLayout(false);
            this.SearchNavigationPage.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.TipoRadioGroup.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.NoFoliogroupControl)).EndInit();
            this.NoFoliogroupControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.NoFolioTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.CriterioGroupControl)).EndInit();
            this.CriterioGroupControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl4)).EndInit();
            this.layoutControl4.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.TipoArchivoscheckedComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoEnvioComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MesInicialComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EstatusComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MotivoComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MesFinalComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem7)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem8)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem10)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem11)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem12)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EstatusLayoutControlItem)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraBars.Navigation.NavigationPane navigationPane1;
        private DevExpress.XtraBars.Navigation.NavigationPage SearchNavigationPage;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private System.Windows.Forms.Panel panel1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraEditors.GroupControl CriterioGroupControl;
        private DevExpress.XtraLayout.LayoutControl layoutControl4;
        private DevExpress.XtraEditors.ComboBoxEdit AnioComboBoxEdit;
        private DevExpress.XtraEditors.ComboBoxEdit TipoEnvioComboBoxEdit;
        private DevExpress.XtraEditors.ComboBoxEdit MesInicialComboBoxEdit;
        private DevExpress.XtraEditors.ComboBoxEdit EstatusComboBoxEdit;
        private DevExpress.XtraEditors.ComboBoxEdit MotivoComboBoxEdit;
        private DevExpress.XtraEditors.ComboBoxEdit MesFinalComboBoxEdit;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup4;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem6;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem7;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem8;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem10;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem11;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem12;
        private DevExpress.XtraLayout.LayoutControl layoutControl5;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label Descargadoslabel;
        private System.Windows.Forms.Label Importadoslabel;
        private System.Windows.Forms.Label EncontradosLabel;
        private DevExpress.XtraEditors.ProgressBarControl StepsProgressBarControl;
        private DevExpress.XtraLayout.LayoutControlGroup PanelProcessLayoutControlGroup;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem16;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem17;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem18;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem19;
        private DevExpress.XtraLayout.LayoutControlItem DownLoadLayoutControlItem;
        private DevExpress.XtraEditors.GroupControl NoFoliogroupControl;
        private DevExpress.XtraEditors.TextEdit NoFolioTextEdit;
        private DevExpress.XtraBars.BarButtonItem SearchBarButtonItem;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        private DevExpress.XtraEditors.RadioGroup TipoRadioGroup;
        private DevExpress.XtraEditors.CheckedComboBoxEdit TipoArchivoscheckedComboBoxEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraEditors.LabelControl EmpresaLabelControl;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
        private DevExpress.XtraEditors.LabelControl EstatusLabelControl;
        private DevExpress.XtraLayout.LayoutControlItem EstatusLayoutControlItem;
    }
}
