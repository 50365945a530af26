namespace AuditaNET.Forms.Utilerias
{
	partial class xANR100010FF : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
	{
		/// <summary>
		/// Variable del diseñador requerida.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Limpiar los recursos que se estén usando.
		/// </summary>
		/// <param name="disposing">true si los recursos administrados se deben eliminar; false en caso contrario.</param>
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANR100010FF));
			DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
			DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
			DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
			DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem1 = new DevExpress.Utils.ToolTipSeparatorItem();
			DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
			this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
			this.OrigenbuttonEdit = new DevExpress.XtraEditors.ButtonEdit();
			this.TipoDocumentobuttonEdit = new DevExpress.XtraEditors.ButtonEdit();
			this.RFCEmisortextEdit = new DevExpress.XtraEditors.TextEdit();
			this.RFCReceptortextEdit = new DevExpress.XtraEditors.TextEdit();
			this.AniotextEdit = new DevExpress.XtraEditors.TextEdit();
			this.MestextEdit = new DevExpress.XtraEditors.TextEdit();
			this.UUIDtextEdit = new DevExpress.XtraEditors.TextEdit();
			this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
			this.OrigenlayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
			this.layoutControlItem5 = new DevExpress.XtraLayout.LayoutControlItem();
			this.AniolayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
			this.MeslayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
			this.UUIDlayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
			this.emptySpaceItem1 = new DevExpress.XtraLayout.EmptySpaceItem();
			this.emptySpaceItem2 = new DevExpress.XtraLayout.EmptySpaceItem();
			this.layoutControlItem6 = new DevExpress.XtraLayout.LayoutControlItem();
			this.RFCEmisorlayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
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
			((System.ComponentModel.ISupportInitialize)(this.RFCEmisortextEdit.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.RFCReceptortextEdit.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.AniotextEdit.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.MestextEdit.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.UUIDtextEdit.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.OrigenlayoutControlItem)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.AniolayoutControlItem)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.MeslayoutControlItem)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.UUIDlayoutControlItem)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.RFCEmisorlayoutControlItem)).BeginInit();
			this.SuspendLayout();
			// 
			// RibbonControl
			// 
			this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
			// 
			// 
			// 
			this.RibbonControl.ExpandCollapseItem.Id = 0;
			this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.BuildBarButtonItem});
			this.RibbonControl.MaxItemId = 12;
			this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.OptionsRibbonPage});
			// 
			// 
			// 
			this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Left;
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
			this.ClientPanel.Size = new System.Drawing.Size(790, 108);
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
			this.layoutControl1.Controls.Add(this.RFCEmisortextEdit);
			this.layoutControl1.Controls.Add(this.RFCReceptortextEdit);
			this.layoutControl1.Controls.Add(this.AniotextEdit);
			this.layoutControl1.Controls.Add(this.MestextEdit);
			this.layoutControl1.Controls.Add(this.UUIDtextEdit);
			this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.layoutControl1.Location = new System.Drawing.Point(0, 0);
			this.layoutControl1.Name = "layoutControl1";
			this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
			this.layoutControl1.Root = this.layoutControlGroup1;
			this.layoutControl1.Size = new System.Drawing.Size(790, 108);
			this.layoutControl1.TabIndex = 0;
			this.layoutControl1.Text = "layoutControl1";
			// 
			// OrigenbuttonEdit
			// 
			this.OrigenbuttonEdit.Location = new System.Drawing.Point(598, 12);
			this.OrigenbuttonEdit.MenuManager = this.RibbonControl;
			this.OrigenbuttonEdit.Name = "OrigenbuttonEdit";
			this.OrigenbuttonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
			this.OrigenbuttonEdit.Properties.ReadOnly = true;
			this.OrigenbuttonEdit.Size = new System.Drawing.Size(180, 20);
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
			this.TipoDocumentobuttonEdit.Properties.ReadOnly = true;
			this.TipoDocumentobuttonEdit.Size = new System.Drawing.Size(154, 20);
			this.TipoDocumentobuttonEdit.StyleController = this.layoutControl1;
			this.TipoDocumentobuttonEdit.TabIndex = 13;
			this.TipoDocumentobuttonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.TipoDocumentobuttonEdit_ButtonClick);
			// 
			// RFCEmisortextEdit
			// 
			this.RFCEmisortextEdit.Location = new System.Drawing.Point(598, 36);
			this.RFCEmisortextEdit.MenuManager = this.RibbonControl;
			this.RFCEmisortextEdit.Name = "RFCEmisortextEdit";
			this.RFCEmisortextEdit.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
			this.RFCEmisortextEdit.Size = new System.Drawing.Size(180, 20);
			this.RFCEmisortextEdit.StyleController = this.layoutControl1;
			this.RFCEmisortextEdit.TabIndex = 14;
			// 
			// RFCReceptortextEdit
			// 
			this.RFCReceptortextEdit.Location = new System.Drawing.Point(330, 36);
			this.RFCReceptortextEdit.MenuManager = this.RibbonControl;
			this.RFCReceptortextEdit.Name = "RFCReceptortextEdit";
			this.RFCReceptortextEdit.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
			this.RFCReceptortextEdit.Size = new System.Drawing.Size(184, 20);
			this.RFCReceptortextEdit.StyleController = this.layoutControl1;
			this.RFCReceptortextEdit.TabIndex = 15;
			// 
			// AniotextEdit
			// 
			this.AniotextEdit.Enabled = false;
			this.AniotextEdit.Location = new System.Drawing.Point(92, 12);
			this.AniotextEdit.MenuManager = this.RibbonControl;
			this.AniotextEdit.Name = "AniotextEdit";
			this.AniotextEdit.Size = new System.Drawing.Size(154, 20);
			this.AniotextEdit.StyleController = this.layoutControl1;
			this.AniotextEdit.TabIndex = 16;
			// 
			// MestextEdit
			// 
			this.MestextEdit.Enabled = false;
			this.MestextEdit.Location = new System.Drawing.Point(330, 12);
			this.MestextEdit.MenuManager = this.RibbonControl;
			this.MestextEdit.Name = "MestextEdit";
			this.MestextEdit.Size = new System.Drawing.Size(184, 20);
			this.MestextEdit.StyleController = this.layoutControl1;
			this.MestextEdit.TabIndex = 17;
			// 
			// UUIDtextEdit
			// 
			this.UUIDtextEdit.Location = new System.Drawing.Point(92, 60);
			this.UUIDtextEdit.MenuManager = this.RibbonControl;
			this.UUIDtextEdit.Name = "UUIDtextEdit";
			this.UUIDtextEdit.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
			this.UUIDtextEdit.Size = new System.Drawing.Size(422, 20);
			this.UUIDtextEdit.StyleController = this.layoutControl1;
			this.UUIDtextEdit.TabIndex = 18;
			// 
			// layoutControlGroup1
			// 
			this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
			this.layoutControlGroup1.GroupBordersVisible = false;
			this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.OrigenlayoutControlItem,
            this.layoutControlItem5,
            this.AniolayoutControlItem,
            this.MeslayoutControlItem,
            this.UUIDlayoutControlItem,
            this.emptySpaceItem1,
            this.emptySpaceItem2,
            this.layoutControlItem6,
            this.RFCEmisorlayoutControlItem});
			this.layoutControlGroup1.Name = "Root";
			this.layoutControlGroup1.Size = new System.Drawing.Size(790, 108);
			this.layoutControlGroup1.TextVisible = false;
			// 
			// OrigenlayoutControlItem
			// 
			this.OrigenlayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Black;
			this.OrigenlayoutControlItem.AppearanceItemCaption.Options.UseForeColor = true;
			this.OrigenlayoutControlItem.Control = this.OrigenbuttonEdit;
			this.OrigenlayoutControlItem.Location = new System.Drawing.Point(506, 0);
			this.OrigenlayoutControlItem.Name = "OrigenlayoutControlItem";
			this.OrigenlayoutControlItem.Size = new System.Drawing.Size(264, 24);
			this.OrigenlayoutControlItem.Text = "Origen:";
			this.OrigenlayoutControlItem.TextSize = new System.Drawing.Size(77, 13);
			// 
			// layoutControlItem5
			// 
			this.layoutControlItem5.Control = this.TipoDocumentobuttonEdit;
			this.layoutControlItem5.Location = new System.Drawing.Point(0, 24);
			this.layoutControlItem5.Name = "layoutControlItem5";
			this.layoutControlItem5.Size = new System.Drawing.Size(238, 24);
			this.layoutControlItem5.Text = "Tipo Documento";
			this.layoutControlItem5.TextSize = new System.Drawing.Size(77, 13);
			// 
			// AniolayoutControlItem
			// 
			this.AniolayoutControlItem.Control = this.AniotextEdit;
			this.AniolayoutControlItem.CustomizationFormText = "Año";
			this.AniolayoutControlItem.Location = new System.Drawing.Point(0, 0);
			this.AniolayoutControlItem.Name = "AniolayoutControlItem";
			this.AniolayoutControlItem.Size = new System.Drawing.Size(238, 24);
			this.AniolayoutControlItem.Text = "Año";
			this.AniolayoutControlItem.TextSize = new System.Drawing.Size(77, 13);
			// 
			// MeslayoutControlItem
			// 
			this.MeslayoutControlItem.Control = this.MestextEdit;
			this.MeslayoutControlItem.Location = new System.Drawing.Point(238, 0);
			this.MeslayoutControlItem.Name = "MeslayoutControlItem";
			this.MeslayoutControlItem.Size = new System.Drawing.Size(268, 24);
			this.MeslayoutControlItem.Text = "Mes";
			this.MeslayoutControlItem.TextSize = new System.Drawing.Size(77, 13);
			// 
			// UUIDlayoutControlItem
			// 
			this.UUIDlayoutControlItem.Control = this.UUIDtextEdit;
			this.UUIDlayoutControlItem.CustomizationFormText = "UUID";
			this.UUIDlayoutControlItem.Location = new System.Drawing.Point(0, 48);
			this.UUIDlayoutControlItem.Name = "UUIDlayoutControlItem";
			this.UUIDlayoutControlItem.Size = new System.Drawing.Size(506, 24);
			this.UUIDlayoutControlItem.Text = "UUID";
			this.UUIDlayoutControlItem.TextSize = new System.Drawing.Size(77, 13);
			// 
			// emptySpaceItem1
			// 
			this.emptySpaceItem1.AllowHotTrack = false;
			this.emptySpaceItem1.Location = new System.Drawing.Point(0, 72);
			this.emptySpaceItem1.Name = "emptySpaceItem1";
			this.emptySpaceItem1.Size = new System.Drawing.Size(770, 16);
			this.emptySpaceItem1.TextSize = new System.Drawing.Size(0, 0);
			// 
			// emptySpaceItem2
			// 
			this.emptySpaceItem2.AllowHotTrack = false;
			this.emptySpaceItem2.Location = new System.Drawing.Point(506, 48);
			this.emptySpaceItem2.Name = "emptySpaceItem2";
			this.emptySpaceItem2.Size = new System.Drawing.Size(264, 24);
			this.emptySpaceItem2.TextSize = new System.Drawing.Size(0, 0);
			// 
			// layoutControlItem6
			// 
			this.layoutControlItem6.Control = this.RFCReceptortextEdit;
			this.layoutControlItem6.Location = new System.Drawing.Point(238, 24);
			this.layoutControlItem6.Name = "layoutControlItem6";
			this.layoutControlItem6.Size = new System.Drawing.Size(268, 24);
			this.layoutControlItem6.Text = "RFC Cliente";
			this.layoutControlItem6.TextSize = new System.Drawing.Size(77, 13);
			// 
			// RFCEmisorlayoutControlItem
			// 
			this.RFCEmisorlayoutControlItem.Control = this.RFCEmisortextEdit;
			this.RFCEmisorlayoutControlItem.Location = new System.Drawing.Point(506, 24);
			this.RFCEmisorlayoutControlItem.Name = "RFCEmisorlayoutControlItem";
			this.RFCEmisorlayoutControlItem.Size = new System.Drawing.Size(264, 24);
			this.RFCEmisorlayoutControlItem.Text = "RFC Proveedor";
			this.RFCEmisorlayoutControlItem.TextSize = new System.Drawing.Size(77, 13);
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
			this.BuildBarButtonItem.Caption = "Consultar";
			this.BuildBarButtonItem.Id = 9;
			this.BuildBarButtonItem.ImageOptions.Image = global::AuditaNET.Properties.Resources._4;
			this.BuildBarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._4;
			this.BuildBarButtonItem.Name = "BuildBarButtonItem";
			this.BuildBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
			toolTipTitleItem1.Text = "Consulta";
			toolTipItem1.LeftIndent = 6;
			toolTipItem1.Text = "Ejecuta la consulta especifica";
			toolTipTitleItem2.LeftIndent = 6;
			toolTipTitleItem2.Text = "Soluciones Ejemplo";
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
			// xANR100010FF
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(790, 273);
			this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANR100010FF.IconOptions.Icon")));
			this.Name = "xANR100010FF";
			this.Text = "Busqueda Especifica Comprobantes Importados SAT";
			this.Load += new System.EventHandler(this.xANR100010FF_Load);
			((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
			this.ClientPanel.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
			this.layoutControl1.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.OrigenbuttonEdit.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.TipoDocumentobuttonEdit.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.RFCEmisortextEdit.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.RFCReceptortextEdit.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.AniotextEdit.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.MestextEdit.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.UUIDtextEdit.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.OrigenlayoutControlItem)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.AniolayoutControlItem)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.MeslayoutControlItem)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.UUIDlayoutControlItem)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.RFCEmisorlayoutControlItem)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion

		private LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack Callback;
        private LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash LoadingSplash;
        private CLS_ImpuestoProductoBAL ImpuestoProductoBAL;

        private DevExpress.XtraBars.BarButtonItem BuildBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage OptionsRibbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup GeneralRibbonPageGroup;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraEditors.ButtonEdit OrigenbuttonEdit;
        private DevExpress.XtraLayout.LayoutControlItem OrigenlayoutControlItem;
        private System.Windows.Forms.Timer Progresstimer;
        private DevExpress.XtraEditors.ButtonEdit TipoDocumentobuttonEdit;
        private DevExpress.XtraEditors.TextEdit RFCEmisortextEdit;
        private DevExpress.XtraEditors.TextEdit RFCReceptortextEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem5;
        private DevExpress.XtraLayout.LayoutControlItem RFCEmisorlayoutControlItem;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem6;
        private DevExpress.XtraEditors.TextEdit AniotextEdit;
        private DevExpress.XtraEditors.TextEdit MestextEdit;
        private DevExpress.XtraEditors.TextEdit UUIDtextEdit;
        private DevExpress.XtraLayout.LayoutControlItem AniolayoutControlItem;
        private DevExpress.XtraLayout.LayoutControlItem MeslayoutControlItem;
        private DevExpress.XtraLayout.LayoutControlItem UUIDlayoutControlItem;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem1;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem2;
    }
}
