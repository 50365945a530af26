namespace AuditaNET.Forms.Utilerias
{
    partial class xANU100010EEAV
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANU100010EEAV));
            DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem1 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.OrigenbuttonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.TipoDocumentobuttonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.FullMonthcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.FInicialdateEdit = new DevExpress.XtraEditors.DateEdit();
            this.FFinaldateEdit = new DevExpress.XtraEditors.DateEdit();
            this.MescomboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.AniospinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.InformacionmemoEdit = new DevExpress.XtraEditors.MemoEdit();
            this.RFCReceptortextEdit = new DevExpress.XtraEditors.TextEdit();
            this.RFCEmisortextEdit = new DevExpress.XtraEditors.TextEdit();
            this.day4FilecheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.OrigenlayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem5 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem1 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.FIniciallayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.FFinallayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.MeslayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.AniolayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem6 = new DevExpress.XtraLayout.LayoutControlItem();
            this.OptionsRibbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.GeneralRibbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.BuildBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.Progresstimer = new System.Windows.Forms.Timer(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.OrigenbuttonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoDocumentobuttonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FullMonthcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FInicialdateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FInicialdateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FFinaldateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FFinaldateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MescomboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AniospinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.InformacionmemoEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RFCReceptortextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RFCEmisortextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.day4FilecheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.OrigenlayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FIniciallayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FFinallayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MeslayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AniolayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.BuildBarButtonItem});
            this.RibbonControl.MaxItemId = 11;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.OptionsRibbonPage});
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(790, 141);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 141);
            this.ClientPanel.Size = new System.Drawing.Size(790, 173);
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
            this.layoutControl1.Controls.Add(this.OrigenbuttonEdit);
            this.layoutControl1.Controls.Add(this.TipoDocumentobuttonEdit);
            this.layoutControl1.Controls.Add(this.FullMonthcheckEdit);
            this.layoutControl1.Controls.Add(this.FInicialdateEdit);
            this.layoutControl1.Controls.Add(this.FFinaldateEdit);
            this.layoutControl1.Controls.Add(this.MescomboBoxEdit);
            this.layoutControl1.Controls.Add(this.AniospinEdit);
            this.layoutControl1.Controls.Add(this.InformacionmemoEdit);
            this.layoutControl1.Controls.Add(this.RFCReceptortextEdit);
            this.layoutControl1.Controls.Add(this.RFCEmisortextEdit);
            this.layoutControl1.Controls.Add(this.day4FilecheckEdit);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(790, 173);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // OrigenbuttonEdit
            // 
            this.OrigenbuttonEdit.Location = new System.Drawing.Point(475, 12);
            this.OrigenbuttonEdit.MenuManager = this.RibbonControl;
            this.OrigenbuttonEdit.Name = "OrigenbuttonEdit";
            this.OrigenbuttonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.OrigenbuttonEdit.Size = new System.Drawing.Size(303, 20);
            this.OrigenbuttonEdit.StyleController = this.layoutControl1;
            this.OrigenbuttonEdit.TabIndex = 8;
            this.OrigenbuttonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.OrigenbuttonEdit_ButtonClick);
            // 
            // TipoDocumentobuttonEdit
            // 
            this.TipoDocumentobuttonEdit.Location = new System.Drawing.Point(92, 36);
            this.TipoDocumentobuttonEdit.MenuManager = this.RibbonControl;
            this.TipoDocumentobuttonEdit.Name = "TipoDocumentobuttonEdit";
            this.TipoDocumentobuttonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.TipoDocumentobuttonEdit.Size = new System.Drawing.Size(300, 20);
            this.TipoDocumentobuttonEdit.StyleController = this.layoutControl1;
            this.TipoDocumentobuttonEdit.TabIndex = 13;
            this.TipoDocumentobuttonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.TipoDocumentobuttonEdit_ButtonClick);
            // 
            // FullMonthcheckEdit
            // 
            this.FullMonthcheckEdit.EditValue = true;
            this.FullMonthcheckEdit.Location = new System.Drawing.Point(396, 36);
            this.FullMonthcheckEdit.MenuManager = this.RibbonControl;
            this.FullMonthcheckEdit.Name = "FullMonthcheckEdit";
            this.FullMonthcheckEdit.Properties.Caption = "Mes Completo";
            this.FullMonthcheckEdit.Size = new System.Drawing.Size(189, 20);
            this.FullMonthcheckEdit.StyleController = this.layoutControl1;
            this.FullMonthcheckEdit.TabIndex = 18;
            this.FullMonthcheckEdit.CheckedChanged += new System.EventHandler(this.FullMonthcheckEdit_CheckedChanged);
            // 
            // FInicialdateEdit
            // 
            this.FInicialdateEdit.EditValue = null;
            this.FInicialdateEdit.Location = new System.Drawing.Point(92, 60);
            this.FInicialdateEdit.MenuManager = this.RibbonControl;
            this.FInicialdateEdit.Name = "FInicialdateEdit";
            this.FInicialdateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FInicialdateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FInicialdateEdit.Size = new System.Drawing.Size(300, 20);
            this.FInicialdateEdit.StyleController = this.layoutControl1;
            this.FInicialdateEdit.TabIndex = 19;
            // 
            // FFinaldateEdit
            // 
            this.FFinaldateEdit.EditValue = null;
            this.FFinaldateEdit.Location = new System.Drawing.Point(476, 60);
            this.FFinaldateEdit.MenuManager = this.RibbonControl;
            this.FFinaldateEdit.Name = "FFinaldateEdit";
            this.FFinaldateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FFinaldateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FFinaldateEdit.Size = new System.Drawing.Size(302, 20);
            this.FFinaldateEdit.StyleController = this.layoutControl1;
            this.FFinaldateEdit.TabIndex = 20;
            // 
            // MescomboBoxEdit
            // 
            this.MescomboBoxEdit.Enabled = false;
            this.MescomboBoxEdit.Location = new System.Drawing.Point(272, 12);
            this.MescomboBoxEdit.MenuManager = this.RibbonControl;
            this.MescomboBoxEdit.Name = "MescomboBoxEdit";
            this.MescomboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.MescomboBoxEdit.Properties.Items.AddRange(new object[] {
            "Enero",
            "Febrero",
            "Marzo",
            "Abril",
            "Mayo",
            "Junio",
            "Julio",
            "Agosto",
            "Septiembre",
            "Octubre",
            "Noviembre",
            "Diciembre"});
            this.MescomboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.MescomboBoxEdit.Size = new System.Drawing.Size(119, 20);
            this.MescomboBoxEdit.StyleController = this.layoutControl1;
            this.MescomboBoxEdit.TabIndex = 21;
            this.MescomboBoxEdit.SelectedIndexChanged += new System.EventHandler(this.MescomboBoxEdit_SelectedIndexChanged);
            // 
            // AniospinEdit
            // 
            this.AniospinEdit.EditValue = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.AniospinEdit.Enabled = false;
            this.AniospinEdit.Location = new System.Drawing.Point(92, 12);
            this.AniospinEdit.MenuManager = this.RibbonControl;
            this.AniospinEdit.Name = "AniospinEdit";
            this.AniospinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.AniospinEdit.Properties.IsFloatValue = false;
            this.AniospinEdit.Properties.Mask.EditMask = "F00";
            this.AniospinEdit.Size = new System.Drawing.Size(96, 20);
            this.AniospinEdit.StyleController = this.layoutControl1;
            this.AniospinEdit.TabIndex = 22;
            this.AniospinEdit.EditValueChanged += new System.EventHandler(this.AniospinEdit_EditValueChanged);
            // 
            // InformacionmemoEdit
            // 
            this.InformacionmemoEdit.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.InformacionmemoEdit.Location = new System.Drawing.Point(12, 118);
            this.InformacionmemoEdit.MenuManager = this.RibbonControl;
            this.InformacionmemoEdit.Name = "InformacionmemoEdit";
            this.InformacionmemoEdit.Properties.ReadOnly = true;
            this.InformacionmemoEdit.Size = new System.Drawing.Size(766, 43);
            this.InformacionmemoEdit.StyleController = this.layoutControl1;
            this.InformacionmemoEdit.TabIndex = 23;
            // 
            // RFCReceptortextEdit
            // 
            this.RFCReceptortextEdit.Location = new System.Drawing.Point(92, 84);
            this.RFCReceptortextEdit.MenuManager = this.RibbonControl;
            this.RFCReceptortextEdit.Name = "RFCReceptortextEdit";
            this.RFCReceptortextEdit.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.RFCReceptortextEdit.Size = new System.Drawing.Size(300, 20);
            this.RFCReceptortextEdit.StyleController = this.layoutControl1;
            this.RFCReceptortextEdit.TabIndex = 24;
            // 
            // RFCEmisortextEdit
            // 
            this.RFCEmisortextEdit.Location = new System.Drawing.Point(476, 84);
            this.RFCEmisortextEdit.MenuManager = this.RibbonControl;
            this.RFCEmisortextEdit.Name = "RFCEmisortextEdit";
            this.RFCEmisortextEdit.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.RFCEmisortextEdit.Size = new System.Drawing.Size(302, 20);
            this.RFCEmisortextEdit.StyleController = this.layoutControl1;
            this.RFCEmisortextEdit.TabIndex = 25;
            // 
            // day4FilecheckEdit
            // 
            this.day4FilecheckEdit.Location = new System.Drawing.Point(589, 36);
            this.day4FilecheckEdit.MenuManager = this.RibbonControl;
            this.day4FilecheckEdit.Name = "day4FilecheckEdit";
            this.day4FilecheckEdit.Properties.Caption = "Día de información por archivo";
            this.day4FilecheckEdit.Size = new System.Drawing.Size(189, 20);
            this.day4FilecheckEdit.StyleController = this.layoutControl1;
            this.day4FilecheckEdit.TabIndex = 26;
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.OrigenlayoutControlItem,
            this.layoutControlItem5,
            this.emptySpaceItem1,
            this.FIniciallayoutControlItem,
            this.FFinallayoutControlItem,
            this.MeslayoutControlItem,
            this.AniolayoutControlItem,
            this.layoutControlItem2,
            this.layoutControlItem1,
            this.layoutControlItem3,
            this.layoutControlItem4,
            this.layoutControlItem6});
            this.layoutControlGroup1.Name = "Root";
            this.layoutControlGroup1.Size = new System.Drawing.Size(790, 173);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // OrigenlayoutControlItem
            // 
            this.OrigenlayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Black;
            this.OrigenlayoutControlItem.AppearanceItemCaption.Options.UseForeColor = true;
            this.OrigenlayoutControlItem.Control = this.OrigenbuttonEdit;
            this.OrigenlayoutControlItem.Location = new System.Drawing.Point(383, 0);
            this.OrigenlayoutControlItem.Name = "OrigenlayoutControlItem";
            this.OrigenlayoutControlItem.Size = new System.Drawing.Size(387, 24);
            this.OrigenlayoutControlItem.Text = "Origen:";
            this.OrigenlayoutControlItem.TextSize = new System.Drawing.Size(77, 13);
            // 
            // layoutControlItem5
            // 
            this.layoutControlItem5.Control = this.TipoDocumentobuttonEdit;
            this.layoutControlItem5.Location = new System.Drawing.Point(0, 24);
            this.layoutControlItem5.Name = "layoutControlItem5";
            this.layoutControlItem5.Size = new System.Drawing.Size(384, 24);
            this.layoutControlItem5.Text = "Tipo Documento";
            this.layoutControlItem5.TextSize = new System.Drawing.Size(77, 13);
            // 
            // emptySpaceItem1
            // 
            this.emptySpaceItem1.AllowHotTrack = false;
            this.emptySpaceItem1.Location = new System.Drawing.Point(0, 96);
            this.emptySpaceItem1.MaxSize = new System.Drawing.Size(770, 10);
            this.emptySpaceItem1.MinSize = new System.Drawing.Size(770, 10);
            this.emptySpaceItem1.Name = "emptySpaceItem1";
            this.emptySpaceItem1.Size = new System.Drawing.Size(770, 10);
            this.emptySpaceItem1.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.emptySpaceItem1.TextSize = new System.Drawing.Size(0, 0);
            // 
            // FIniciallayoutControlItem
            // 
            this.FIniciallayoutControlItem.Control = this.FInicialdateEdit;
            this.FIniciallayoutControlItem.Location = new System.Drawing.Point(0, 48);
            this.FIniciallayoutControlItem.Name = "FIniciallayoutControlItem";
            this.FIniciallayoutControlItem.Size = new System.Drawing.Size(384, 24);
            this.FIniciallayoutControlItem.Text = "Fecha Inicial";
            this.FIniciallayoutControlItem.TextSize = new System.Drawing.Size(77, 13);
            this.FIniciallayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // FFinallayoutControlItem
            // 
            this.FFinallayoutControlItem.Control = this.FFinaldateEdit;
            this.FFinallayoutControlItem.CustomizationFormText = "Fecha Final";
            this.FFinallayoutControlItem.Location = new System.Drawing.Point(384, 48);
            this.FFinallayoutControlItem.Name = "FFinallayoutControlItem";
            this.FFinallayoutControlItem.Size = new System.Drawing.Size(386, 24);
            this.FFinallayoutControlItem.Text = "Fecha Final";
            this.FFinallayoutControlItem.TextSize = new System.Drawing.Size(77, 13);
            this.FFinallayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // MeslayoutControlItem
            // 
            this.MeslayoutControlItem.Control = this.MescomboBoxEdit;
            this.MeslayoutControlItem.Location = new System.Drawing.Point(180, 0);
            this.MeslayoutControlItem.Name = "MeslayoutControlItem";
            this.MeslayoutControlItem.Size = new System.Drawing.Size(203, 24);
            this.MeslayoutControlItem.Text = "Mes";
            this.MeslayoutControlItem.TextSize = new System.Drawing.Size(77, 13);
            // 
            // AniolayoutControlItem
            // 
            this.AniolayoutControlItem.Control = this.AniospinEdit;
            this.AniolayoutControlItem.Location = new System.Drawing.Point(0, 0);
            this.AniolayoutControlItem.Name = "AniolayoutControlItem";
            this.AniolayoutControlItem.Size = new System.Drawing.Size(180, 24);
            this.AniolayoutControlItem.Text = "Año";
            this.AniolayoutControlItem.TextSize = new System.Drawing.Size(77, 13);
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.InformacionmemoEdit;
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 106);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(770, 47);
            this.layoutControlItem2.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem2.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.FullMonthcheckEdit;
            this.layoutControlItem1.Location = new System.Drawing.Point(384, 24);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(193, 24);
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.RFCReceptortextEdit;
            this.layoutControlItem3.Location = new System.Drawing.Point(0, 72);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(384, 24);
            this.layoutControlItem3.Text = "RFC Cliente";
            this.layoutControlItem3.TextSize = new System.Drawing.Size(77, 13);
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.Control = this.RFCEmisortextEdit;
            this.layoutControlItem4.Location = new System.Drawing.Point(384, 72);
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Size = new System.Drawing.Size(386, 24);
            this.layoutControlItem4.Text = "RFC Proveedor";
            this.layoutControlItem4.TextSize = new System.Drawing.Size(77, 13);
            // 
            // layoutControlItem6
            // 
            this.layoutControlItem6.Control = this.day4FilecheckEdit;
            this.layoutControlItem6.Location = new System.Drawing.Point(577, 24);
            this.layoutControlItem6.Name = "layoutControlItem6";
            this.layoutControlItem6.Size = new System.Drawing.Size(193, 24);
            this.layoutControlItem6.Text = "Dia por Archivo";
            this.layoutControlItem6.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem6.TextVisible = false;
            this.layoutControlItem6.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // OptionsRibbonPage
            // 
            this.OptionsRibbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.GeneralRibbonPageGroup});
            this.OptionsRibbonPage.Name = "OptionsRibbonPage";
            this.OptionsRibbonPage.Text = "Opciones";
            // 
            // GeneralRibbonPageGroup
            // 
            this.GeneralRibbonPageGroup.ItemLinks.Add(this.BuildBarButtonItem);
            this.GeneralRibbonPageGroup.Name = "GeneralRibbonPageGroup";
            this.GeneralRibbonPageGroup.Text = "General";
            // 
            // BuildBarButtonItem
            // 
            this.BuildBarButtonItem.Caption = "Exportar";
            this.BuildBarButtonItem.Id = 9;
            this.BuildBarButtonItem.ImageOptions.Image = global::AuditaNET.Properties.Resources._4;
            this.BuildBarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._2;
            this.BuildBarButtonItem.Name = "BuildBarButtonItem";
            this.BuildBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            toolTipTitleItem1.Text = "Consulta";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Ejecuta la consulta especifica";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "RalleNia";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipSeparatorItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.BuildBarButtonItem.SuperTip = superToolTip1;
            this.BuildBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.BuildBarButtonItem_ItemClick);
            // 
            // Progresstimer
            // 
            this.Progresstimer.Interval = 1000;
            this.Progresstimer.Tick += new System.EventHandler(this.Progresstimer_Tick);
            // 
            // xANU100010EEAV
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(790, 338);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANU100010EEAV.IconOptions.Icon")));
            this.Name = "xANU100010EEAV";
            this.Text = "Exportación Detallada a Excel";
            this.Load += new System.EventHandler(this.xANU100010EEAV_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.OrigenbuttonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoDocumentobuttonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FullMonthcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FInicialdateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FInicialdateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FFinaldateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FFinaldateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MescomboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AniospinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.InformacionmemoEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RFCReceptortextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RFCEmisortextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.day4FilecheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.OrigenlayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FIniciallayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FFinallayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MeslayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AniolayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private DevExpress.XtraBars.BarButtonItem BuildBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage OptionsRibbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup GeneralRibbonPageGroup;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraEditors.ButtonEdit OrigenbuttonEdit;
        private DevExpress.XtraLayout.LayoutControlItem OrigenlayoutControlItem;
        private System.Windows.Forms.Timer Progresstimer;
        private DevExpress.XtraEditors.ButtonEdit TipoDocumentobuttonEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem5;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem1;
        private DevExpress.XtraEditors.CheckEdit FullMonthcheckEdit;
        private DevExpress.XtraEditors.DateEdit FInicialdateEdit;
        private DevExpress.XtraEditors.DateEdit FFinaldateEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraLayout.LayoutControlItem FIniciallayoutControlItem;
        private DevExpress.XtraLayout.LayoutControlItem FFinallayoutControlItem;
        private DevExpress.XtraEditors.ComboBoxEdit MescomboBoxEdit;
        private DevExpress.XtraEditors.SpinEdit AniospinEdit;
        private DevExpress.XtraLayout.LayoutControlItem MeslayoutControlItem;
        private DevExpress.XtraLayout.LayoutControlItem AniolayoutControlItem;
        private DevExpress.XtraEditors.MemoEdit InformacionmemoEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraEditors.TextEdit RFCReceptortextEdit;
        private DevExpress.XtraEditors.TextEdit RFCEmisortextEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
        private DevExpress.XtraEditors.CheckEdit day4FilecheckEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem6;
    }
}
