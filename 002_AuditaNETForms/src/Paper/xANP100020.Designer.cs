namespace AuditaNET.Forms.Paper
{
    partial class xANP100020
    {
        /// <summary>
        /// Variable del diseñador requerida.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        #region [ COMPONENTES ]

        private DevExpress.XtraBars.BarButtonItem GuardarbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage OpcionesribbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup HerramientasribbonPageGroup;
        internal DevExpress.Utils.ImageCollection LargeImageCollection;
        internal DevExpress.XtraLayout.LayoutControl GeneralLayoutControl;
        internal DevExpress.XtraEditors.TextEdit SubjectTextEdit;
        internal DevExpress.XtraEditors.TextEdit EmailTextEdit;
        internal DevExpress.XtraEditors.TextEdit DisplayNameTextEdit;
        internal DevExpress.XtraLayout.LayoutControlItem DisplayNameLayoutControlItem;
        internal DevExpress.XtraLayout.LayoutControlItem EmailLayoutControlItem;
        internal DevExpress.XtraLayout.LayoutControlItem SubjectLayoutControlItem;
        internal DevExpress.XtraLayout.LayoutControlGroup BodyLayoutControlGroup;
        internal DevExpress.XtraLayout.LayoutControlItem BodyLayoutControlItem;
        internal DevExpress.XtraBars.BarDockControl barDockControlLeft;
        internal DevExpress.XtraLayout.LayoutControlGroup LayoutControlGroup1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup2;
        private LORVAVEX.MINETRA.WinForms.HTMLEditor BodyHtmlEditor;


        #endregion

        /// <summary>
        /// Limpiar los recursos que se estén utilizando.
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANP100020));
            DevExpress.Utils.SuperToolTip superToolTip13 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem13 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem13 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem3 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem14 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip14 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem15 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem14 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem4 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem16 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip15 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem17 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem15 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem5 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem18 = new DevExpress.Utils.ToolTipTitleItem();
            mshtml.HTMLDocument hTMLDocument1 = new mshtml.HTMLDocument();
            this.OpcionesribbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.HerramientasribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.GuardarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.LargeImageCollection = new DevExpress.Utils.ImageCollection(this.components);
            this.LayoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.GeneralLayoutControl = new DevExpress.XtraLayout.LayoutControl();
            this.BodyHtmlEditor = new LORVAVEX.MINETRA.WinForms.HTMLEditor();
            this.SubjectTextEdit = new DevExpress.XtraEditors.TextEdit();
            this.EmailTextEdit = new DevExpress.XtraEditors.TextEdit();
            this.DisplayNameTextEdit = new DevExpress.XtraEditors.TextEdit();
            this.layoutControlGroup2 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.DisplayNameLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.EmailLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.SubjectLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.BodyLayoutControlGroup = new DevExpress.XtraLayout.LayoutControlGroup();
            this.BodyLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.barDockControlLeft = new DevExpress.XtraBars.BarDockControl();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LayoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralLayoutControl)).BeginInit();
            this.GeneralLayoutControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.SubjectTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EmailTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DisplayNameTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DisplayNameLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EmailLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SubjectLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.BodyLayoutControlGroup)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.BodyLayoutControlItem)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.GuardarbarButtonItem});
            this.RibbonControl.LargeImages = this.LargeImageCollection;
            this.RibbonControl.MaxItemId = 10;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.OpcionesribbonPage});
            this.RibbonControl.Size = new System.Drawing.Size(940, 131);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.GeneralLayoutControl);
            this.ClientPanel.Controls.Add(this.barDockControlLeft);
            this.ClientPanel.Location = new System.Drawing.Point(0, 131);
            this.ClientPanel.Size = new System.Drawing.Size(940, 547);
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
            // OpcionesribbonPage
            // 
            this.OpcionesribbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.HerramientasribbonPageGroup});
            this.OpcionesribbonPage.Name = "OpcionesribbonPage";
            this.OpcionesribbonPage.Text = "Opciones";
            // 
            // HerramientasribbonPageGroup
            // 
            this.HerramientasribbonPageGroup.ItemLinks.Add(this.GuardarbarButtonItem);
            this.HerramientasribbonPageGroup.Name = "HerramientasribbonPageGroup";
            this.HerramientasribbonPageGroup.Text = "Herramientas";
            // 
            // GuardarbarButtonItem
            // 
            this.GuardarbarButtonItem.Caption = "Guardar";
            this.GuardarbarButtonItem.Id = 9;
            this.GuardarbarButtonItem.LargeImageIndex = 1;
            this.GuardarbarButtonItem.Name = "GuardarbarButtonItem";
            this.GuardarbarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.GuardarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.GuardarbarButtonItem_ItemClick);
            // 
            // LargeImageCollection
            // 
            this.LargeImageCollection.ImageSize = new System.Drawing.Size(32, 32);
            this.LargeImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("LargeImageCollection.ImageStream")));
            this.LargeImageCollection.Images.SetKeyName(0, "Report Edit 2.png");
            this.LargeImageCollection.Images.SetKeyName(1, "Save 2.png");
            this.LargeImageCollection.Images.SetKeyName(2, "Books 3 Add.png");
            this.LargeImageCollection.Images.SetKeyName(3, "exit_32_hot.png");
            this.LargeImageCollection.Images.SetKeyName(4, "Data 0 Sitemap.png");
            this.LargeImageCollection.Images.SetKeyName(5, "Search-Engines.png");
            this.LargeImageCollection.Images.SetKeyName(6, "ExcelIcon64.png");
            this.LargeImageCollection.Images.SetKeyName(7, "Printer.png");
            this.LargeImageCollection.Images.SetKeyName(8, "Printer Search.png");
            this.LargeImageCollection.Images.SetKeyName(9, "Document 2 Add.png");
            this.LargeImageCollection.Images.SetKeyName(10, "Document 2 Edit 2.png");
            this.LargeImageCollection.Images.SetKeyName(11, "Security Security.png");
            this.LargeImageCollection.Images.SetKeyName(12, "Security Delete.png");
            this.LargeImageCollection.Images.SetKeyName(13, "add_24.png");
            this.LargeImageCollection.Images.SetKeyName(14, "Documents Forward.png");
            this.LargeImageCollection.Images.SetKeyName(15, "Documents Down.png");
            this.LargeImageCollection.Images.SetKeyName(16, "Mail Delete.png");
            this.LargeImageCollection.Images.SetKeyName(17, "Mail.png");
            this.LargeImageCollection.Images.SetKeyName(18, "Email Edit.png");
            this.LargeImageCollection.Images.SetKeyName(19, "Help.png");
            this.LargeImageCollection.Images.SetKeyName(20, "Excel.png");
            this.LargeImageCollection.Images.SetKeyName(21, "Printer.png");
            this.LargeImageCollection.Images.SetKeyName(22, "Search.png");
            this.LargeImageCollection.Images.SetKeyName(23, "Eng.png");
            // 
            // LayoutControlGroup1
            // 
            this.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1";
            this.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.False;
            this.LayoutControlGroup1.GroupBordersVisible = false;
            this.LayoutControlGroup1.Location = new System.Drawing.Point(0, 0);
            this.LayoutControlGroup1.Name = "LayoutControlGroup1";
            this.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2;
            this.LayoutControlGroup1.Size = new System.Drawing.Size(774, 426);
            this.LayoutControlGroup1.Text = "LayoutControlGroup1";
            this.LayoutControlGroup1.TextVisible = false;
            // 
            // GeneralLayoutControl
            // 
            this.GeneralLayoutControl.Controls.Add(this.BodyHtmlEditor);
            this.GeneralLayoutControl.Controls.Add(this.SubjectTextEdit);
            this.GeneralLayoutControl.Controls.Add(this.EmailTextEdit);
            this.GeneralLayoutControl.Controls.Add(this.DisplayNameTextEdit);
            this.GeneralLayoutControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.GeneralLayoutControl.Location = new System.Drawing.Point(0, 0);
            this.GeneralLayoutControl.Name = "GeneralLayoutControl";
            this.GeneralLayoutControl.Root = this.layoutControlGroup2;
            this.GeneralLayoutControl.Size = new System.Drawing.Size(940, 547);
            this.GeneralLayoutControl.TabIndex = 7;
            this.GeneralLayoutControl.Text = "LayoutControl1";
            // 
            // BodyHtmlEditor
            // 
            this.BodyHtmlEditor.BodyBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(255)))));
            this.BodyHtmlEditor.BodyInnerHTML = null;
            this.BodyHtmlEditor.BodyInnerText = null;
            this.BodyHtmlEditor.Location = new System.Drawing.Point(24, 115);
            this.BodyHtmlEditor.Name = "BodyHtmlEditor";
            this.BodyHtmlEditor.Size = new System.Drawing.Size(892, 408);
            this.BodyHtmlEditor.TabIndex = 10;
            // 
            // SubjectTextEdit
            // 
            this.SubjectTextEdit.Location = new System.Drawing.Point(131, 60);
            this.SubjectTextEdit.Name = "SubjectTextEdit";
            this.SubjectTextEdit.Properties.MaxLength = 200;
            this.SubjectTextEdit.Size = new System.Drawing.Size(797, 20);
            this.SubjectTextEdit.StyleController = this.GeneralLayoutControl;
            toolTipTitleItem13.Text = "Asunto";
            toolTipItem13.LeftIndent = 6;
            toolTipItem13.Text = "Indica el asunto con el cual se enviara el correo electronico";
            toolTipTitleItem14.LeftIndent = 6;
            toolTipTitleItem14.Text = "RalleNia";
            superToolTip13.Items.Add(toolTipTitleItem13);
            superToolTip13.Items.Add(toolTipItem13);
            superToolTip13.Items.Add(toolTipSeparatorItem3);
            superToolTip13.Items.Add(toolTipTitleItem14);
            this.SubjectTextEdit.SuperTip = superToolTip13;
            this.SubjectTextEdit.TabIndex = 7;
            // 
            // EmailTextEdit
            // 
            this.EmailTextEdit.Location = new System.Drawing.Point(131, 36);
            this.EmailTextEdit.Name = "EmailTextEdit";
            this.EmailTextEdit.Properties.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.EmailTextEdit.Properties.Appearance.Options.UseFont = true;
            this.EmailTextEdit.Properties.MaxLength = 80;
            this.EmailTextEdit.Size = new System.Drawing.Size(797, 20);
            this.EmailTextEdit.StyleController = this.GeneralLayoutControl;
            toolTipTitleItem15.Text = "Email";
            toolTipItem14.LeftIndent = 6;
            toolTipItem14.Text = "Indique el correo electronicom mediante el cual se enviara el correo electronico";
            toolTipTitleItem16.LeftIndent = 6;
            toolTipTitleItem16.Text = "RalleNia";
            superToolTip14.Items.Add(toolTipTitleItem15);
            superToolTip14.Items.Add(toolTipItem14);
            superToolTip14.Items.Add(toolTipSeparatorItem4);
            superToolTip14.Items.Add(toolTipTitleItem16);
            this.EmailTextEdit.SuperTip = superToolTip14;
            this.EmailTextEdit.TabIndex = 6;
            // 
            // DisplayNameTextEdit
            // 
            this.DisplayNameTextEdit.Location = new System.Drawing.Point(131, 12);
            this.DisplayNameTextEdit.Name = "DisplayNameTextEdit";
            this.DisplayNameTextEdit.Properties.MaxLength = 50;
            this.DisplayNameTextEdit.Size = new System.Drawing.Size(797, 20);
            this.DisplayNameTextEdit.StyleController = this.GeneralLayoutControl;
            toolTipTitleItem17.Text = "Nombre a Desplegar";
            toolTipItem15.LeftIndent = 6;
            toolTipItem15.Text = "Indica el nombre que se desplegara como remitente del correo electronico";
            toolTipTitleItem18.LeftIndent = 6;
            toolTipTitleItem18.Text = "RalleNia";
            superToolTip15.Items.Add(toolTipTitleItem17);
            superToolTip15.Items.Add(toolTipItem15);
            superToolTip15.Items.Add(toolTipSeparatorItem5);
            superToolTip15.Items.Add(toolTipTitleItem18);
            this.DisplayNameTextEdit.SuperTip = superToolTip15;
            this.DisplayNameTextEdit.TabIndex = 5;
            // 
            // layoutControlGroup2
            // 
            this.layoutControlGroup2.CustomizationFormText = "LayoutControlGroup1";
            this.layoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.False;
            this.layoutControlGroup2.GroupBordersVisible = false;
            this.layoutControlGroup2.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.DisplayNameLayoutControlItem,
            this.EmailLayoutControlItem,
            this.SubjectLayoutControlItem,
            this.BodyLayoutControlGroup});
            this.layoutControlGroup2.Location = new System.Drawing.Point(0, 0);
            this.layoutControlGroup2.Name = "LayoutControlGroup1";
            this.layoutControlGroup2.OptionsItemText.TextToControlDistance = 2;
            this.layoutControlGroup2.Size = new System.Drawing.Size(940, 547);
            this.layoutControlGroup2.Text = "LayoutControlGroup1";
            this.layoutControlGroup2.TextVisible = false;
            // 
            // DisplayNameLayoutControlItem
            // 
            this.DisplayNameLayoutControlItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.DisplayNameLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            this.DisplayNameLayoutControlItem.AppearanceItemCaption.Options.UseFont = true;
            this.DisplayNameLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = true;
            this.DisplayNameLayoutControlItem.Control = this.DisplayNameTextEdit;
            this.DisplayNameLayoutControlItem.CustomizationFormText = "Nombre a Desplegar:";
            this.DisplayNameLayoutControlItem.Location = new System.Drawing.Point(0, 0);
            this.DisplayNameLayoutControlItem.Name = "DisplayNameLayoutControlItem";
            this.DisplayNameLayoutControlItem.Size = new System.Drawing.Size(920, 24);
            this.DisplayNameLayoutControlItem.Text = "Nombre a Desplegar:";
            this.DisplayNameLayoutControlItem.TextSize = new System.Drawing.Size(117, 13);
            // 
            // EmailLayoutControlItem
            // 
            this.EmailLayoutControlItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.EmailLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            this.EmailLayoutControlItem.AppearanceItemCaption.Options.UseFont = true;
            this.EmailLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = true;
            this.EmailLayoutControlItem.Control = this.EmailTextEdit;
            this.EmailLayoutControlItem.CustomizationFormText = "Email:";
            this.EmailLayoutControlItem.Location = new System.Drawing.Point(0, 24);
            this.EmailLayoutControlItem.Name = "EmailLayoutControlItem";
            this.EmailLayoutControlItem.Size = new System.Drawing.Size(920, 24);
            this.EmailLayoutControlItem.Text = "Email:";
            this.EmailLayoutControlItem.TextSize = new System.Drawing.Size(117, 13);
            // 
            // SubjectLayoutControlItem
            // 
            this.SubjectLayoutControlItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.SubjectLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            this.SubjectLayoutControlItem.AppearanceItemCaption.Options.UseFont = true;
            this.SubjectLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = true;
            this.SubjectLayoutControlItem.Control = this.SubjectTextEdit;
            this.SubjectLayoutControlItem.CustomizationFormText = "Asunto:";
            this.SubjectLayoutControlItem.Location = new System.Drawing.Point(0, 48);
            this.SubjectLayoutControlItem.Name = "SubjectLayoutControlItem";
            this.SubjectLayoutControlItem.Size = new System.Drawing.Size(920, 24);
            this.SubjectLayoutControlItem.Text = "Asunto:";
            this.SubjectLayoutControlItem.TextSize = new System.Drawing.Size(117, 13);
            // 
            // BodyLayoutControlGroup
            // 
            this.BodyLayoutControlGroup.CustomizationFormText = "Cuerpo del Correo";
            this.BodyLayoutControlGroup.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.BodyLayoutControlItem});
            this.BodyLayoutControlGroup.Location = new System.Drawing.Point(0, 72);
            this.BodyLayoutControlGroup.Name = "BodyLayoutControlGroup";
            this.BodyLayoutControlGroup.OptionsItemText.TextToControlDistance = 2;
            this.BodyLayoutControlGroup.Size = new System.Drawing.Size(920, 455);
            this.BodyLayoutControlGroup.Text = "Cuerpo del Correo";
            // 
            // BodyLayoutControlItem
            // 
            this.BodyLayoutControlItem.Control = this.BodyHtmlEditor;
            this.BodyLayoutControlItem.CustomizationFormText = "LayoutControlItem3";
            this.BodyLayoutControlItem.Location = new System.Drawing.Point(0, 0);
            this.BodyLayoutControlItem.Name = "BodyLayoutControlItem";
            this.BodyLayoutControlItem.Size = new System.Drawing.Size(896, 412);
            this.BodyLayoutControlItem.Text = "BodyLayoutControlItem";
            this.BodyLayoutControlItem.TextSize = new System.Drawing.Size(0, 0);
            this.BodyLayoutControlItem.TextToControlDistance = 0;
            this.BodyLayoutControlItem.TextVisible = false;
            // 
            // barDockControlLeft
            // 
            this.barDockControlLeft.CausesValidation = false;
            this.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left;
            this.barDockControlLeft.Location = new System.Drawing.Point(0, 0);
            this.barDockControlLeft.Size = new System.Drawing.Size(0, 547);
            // 
            // xANP100020
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(940, 709);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MinimizeBox = false;
            this.Name = "xANP100020";
            this.Text = "Editar Plantillas";
            this.Activated += new System.EventHandler(this.xANP100020_Activated);
            this.Load += new System.EventHandler(this.xANP100020_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LayoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralLayoutControl)).EndInit();
            this.GeneralLayoutControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.SubjectTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EmailTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DisplayNameTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DisplayNameLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EmailLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SubjectLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.BodyLayoutControlGroup)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.BodyLayoutControlItem)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
