namespace AuditaNET.Forms.Articulo69
{
    partial class xANP200114
    {
        private System.ComponentModel.IContainer components;
        internal DevExpress.XtraLayout.LayoutControl GeneralLayoutControl;
        internal DevExpress.XtraEditors.SimpleButton CancelSimpleButton;
        internal DevExpress.XtraEditors.SimpleButton AcceptSimpleButton;
        public DevExpress.XtraEditors.TextEdit TextEditID;
        internal DevExpress.XtraLayout.LayoutControlGroup LayoutControlGroup1;
        internal DevExpress.XtraLayout.LayoutControlItem ButtonNameLayoutControlItem;
        internal DevExpress.XtraLayout.LayoutControlItem LayoutControlItem1;
        internal DevExpress.XtraLayout.LayoutControlItem LayoutControlItem2;
        internal DevExpress.XtraLayout.EmptySpaceItem EmptySpaceItem2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItemEmpresa;
        public DevExpress.XtraEditors.TextEdit textEditEmpresa;
        private DevExpress.XtraBars.BarStaticItem barStaticItemProyecto;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANP200114));
            DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem1 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            this.GeneralLayoutControl = new DevExpress.XtraLayout.LayoutControl();
            this.CancelSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.AcceptSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.TextEditID = new DevExpress.XtraEditors.TextEdit();
            this.textEditEmpresa = new DevExpress.XtraEditors.TextEdit();
            this.LayoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.ButtonNameLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.LayoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.LayoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.EmptySpaceItem2 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlItemEmpresa = new DevExpress.XtraLayout.LayoutControlItem();
            this.barStaticItemProyecto = new DevExpress.XtraBars.BarStaticItem();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralLayoutControl)).BeginInit();
            this.GeneralLayoutControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.TextEditID.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditEmpresa.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LayoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ButtonNameLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LayoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LayoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EmptySpaceItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItemEmpresa)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.barStaticItemProyecto});
            this.RibbonControl.MaxItemId = 11;
            this.RibbonControl.Size = new System.Drawing.Size(419, 27);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            this.RibbonControl.Click += new System.EventHandler(this.RibbonControl_Click);
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.GeneralLayoutControl);
            this.ClientPanel.Location = new System.Drawing.Point(0, 27);
            this.ClientPanel.Size = new System.Drawing.Size(419, 104);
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
            // GeneralLayoutControl
            // 
            this.GeneralLayoutControl.Controls.Add(this.CancelSimpleButton);
            this.GeneralLayoutControl.Controls.Add(this.AcceptSimpleButton);
            this.GeneralLayoutControl.Controls.Add(this.TextEditID);
            this.GeneralLayoutControl.Controls.Add(this.textEditEmpresa);
            this.GeneralLayoutControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.GeneralLayoutControl.Location = new System.Drawing.Point(0, 0);
            this.GeneralLayoutControl.Name = "GeneralLayoutControl";
            this.GeneralLayoutControl.OptionsView.UseDefaultDragAndDropRendering = false;
            this.GeneralLayoutControl.Root = this.LayoutControlGroup1;
            this.GeneralLayoutControl.Size = new System.Drawing.Size(419, 104);
            this.GeneralLayoutControl.TabIndex = 2;
            this.GeneralLayoutControl.Text = "LayoutControl1";
            // 
            // CancelSimpleButton
            // 
            this.CancelSimpleButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.CancelSimpleButton.Location = new System.Drawing.Point(335, 60);
            this.CancelSimpleButton.Name = "CancelSimpleButton";
            this.CancelSimpleButton.Size = new System.Drawing.Size(72, 22);
            this.CancelSimpleButton.StyleController = this.GeneralLayoutControl;
            this.CancelSimpleButton.TabIndex = 7;
            this.CancelSimpleButton.Text = "Cancelar";
            this.CancelSimpleButton.Click += new System.EventHandler(this.CancelSimpleButton_Click);
            // 
            // AcceptSimpleButton
            // 
            this.AcceptSimpleButton.Location = new System.Drawing.Point(259, 60);
            this.AcceptSimpleButton.Name = "AcceptSimpleButton";
            this.AcceptSimpleButton.Size = new System.Drawing.Size(72, 22);
            this.AcceptSimpleButton.StyleController = this.GeneralLayoutControl;
            this.AcceptSimpleButton.TabIndex = 6;
            this.AcceptSimpleButton.Text = "Aceptar";
            this.AcceptSimpleButton.Click += new System.EventHandler(this.AcceptSimpleButton_Click);
            // 
            // TextEditID
            // 
            this.TextEditID.Location = new System.Drawing.Point(70, 12);
            this.TextEditID.Name = "TextEditID";
            this.TextEditID.Properties.ReadOnly = true;
            this.TextEditID.Size = new System.Drawing.Size(337, 20);
            this.TextEditID.StyleController = this.GeneralLayoutControl;
            this.TextEditID.TabIndex = 1;
            // 
            // textEditEmpresa
            // 
            this.textEditEmpresa.Location = new System.Drawing.Point(70, 36);
            this.textEditEmpresa.MenuManager = this.RibbonControl;
            this.textEditEmpresa.Name = "textEditEmpresa";
            this.textEditEmpresa.Size = new System.Drawing.Size(337, 20);
            this.textEditEmpresa.StyleController = this.GeneralLayoutControl;
            toolTipTitleItem1.Text = "Empresa";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Capturar el nombre de la Empresa.";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "RalleNia";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipSeparatorItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.textEditEmpresa.SuperTip = superToolTip1;
            this.textEditEmpresa.TabIndex = 0;
            this.textEditEmpresa.Validating += new System.ComponentModel.CancelEventHandler(this.textEditEmpresa_Validating);
            // 
            // LayoutControlGroup1
            // 
            this.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1";
            this.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.LayoutControlGroup1.GroupBordersVisible = false;
            this.LayoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.ButtonNameLayoutControlItem,
            this.LayoutControlItem1,
            this.LayoutControlItem2,
            this.EmptySpaceItem2,
            this.layoutControlItemEmpresa});
            this.LayoutControlGroup1.Name = "Root";
            this.LayoutControlGroup1.Size = new System.Drawing.Size(419, 104);
            this.LayoutControlGroup1.TextVisible = false;
            // 
            // ButtonNameLayoutControlItem
            // 
            this.ButtonNameLayoutControlItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ButtonNameLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            this.ButtonNameLayoutControlItem.AppearanceItemCaption.Options.UseFont = true;
            this.ButtonNameLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = true;
            this.ButtonNameLayoutControlItem.Control = this.TextEditID;
            this.ButtonNameLayoutControlItem.CustomizationFormText = "Nombre:";
            this.ButtonNameLayoutControlItem.Location = new System.Drawing.Point(0, 0);
            this.ButtonNameLayoutControlItem.Name = "ButtonNameLayoutControlItem";
            this.ButtonNameLayoutControlItem.Size = new System.Drawing.Size(399, 24);
            this.ButtonNameLayoutControlItem.Text = "ID:";
            this.ButtonNameLayoutControlItem.TextSize = new System.Drawing.Size(55, 13);
            // 
            // LayoutControlItem1
            // 
            this.LayoutControlItem1.Control = this.AcceptSimpleButton;
            this.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1";
            this.LayoutControlItem1.Location = new System.Drawing.Point(247, 48);
            this.LayoutControlItem1.Name = "LayoutControlItem1";
            this.LayoutControlItem1.Size = new System.Drawing.Size(76, 36);
            this.LayoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.LayoutControlItem1.TextVisible = false;
            // 
            // LayoutControlItem2
            // 
            this.LayoutControlItem2.Control = this.CancelSimpleButton;
            this.LayoutControlItem2.CustomizationFormText = "LayoutControlItem2";
            this.LayoutControlItem2.Location = new System.Drawing.Point(323, 48);
            this.LayoutControlItem2.Name = "LayoutControlItem2";
            this.LayoutControlItem2.Size = new System.Drawing.Size(76, 36);
            this.LayoutControlItem2.TextSize = new System.Drawing.Size(0, 0);
            this.LayoutControlItem2.TextVisible = false;
            // 
            // EmptySpaceItem2
            // 
            this.EmptySpaceItem2.AllowHotTrack = false;
            this.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2";
            this.EmptySpaceItem2.Location = new System.Drawing.Point(0, 48);
            this.EmptySpaceItem2.Name = "EmptySpaceItem2";
            this.EmptySpaceItem2.Size = new System.Drawing.Size(247, 36);
            this.EmptySpaceItem2.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlItemEmpresa
            // 
            this.layoutControlItemEmpresa.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.layoutControlItemEmpresa.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            this.layoutControlItemEmpresa.AppearanceItemCaption.Options.UseFont = true;
            this.layoutControlItemEmpresa.AppearanceItemCaption.Options.UseForeColor = true;
            this.layoutControlItemEmpresa.Control = this.textEditEmpresa;
            this.layoutControlItemEmpresa.Location = new System.Drawing.Point(0, 24);
            this.layoutControlItemEmpresa.Name = "layoutControlItemEmpresa";
            this.layoutControlItemEmpresa.Size = new System.Drawing.Size(399, 24);
            this.layoutControlItemEmpresa.Text = "Empresa: ";
            this.layoutControlItemEmpresa.TextSize = new System.Drawing.Size(55, 13);
            // 
            // barStaticItemProyecto
            // 
            this.barStaticItemProyecto.Id = 10;
            this.barStaticItemProyecto.Name = "barStaticItemProyecto";
            // 
            // xANP200114
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(419, 162);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "xANP200114";
            this.Text = "";
            this.Load += new System.EventHandler(this.xANP200114_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralLayoutControl)).EndInit();
            this.GeneralLayoutControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.TextEditID.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditEmpresa.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LayoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ButtonNameLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LayoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LayoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EmptySpaceItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItemEmpresa)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
