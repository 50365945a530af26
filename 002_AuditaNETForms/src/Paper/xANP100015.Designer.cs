namespace AuditaNET.Forms.Paper
{
    partial class xANP100015
    {
        private System.ComponentModel.IContainer components;
        private DevExpress.XtraBars.BarButtonItem GuardarBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        internal DevExpress.Utils.ImageCollection LargeImageCollection;
        private DevExpress.XtraEditors.GroupControl groupControl1;
        private DevExpress.XtraEditors.GroupControl groupControl2;
        private DevExpress.XtraEditors.TimeEdit HoraTimeEdit;
        private DevExpress.XtraEditors.CheckEdit DomingoCheckEdit;
        private DevExpress.XtraEditors.CheckEdit SabadoCheckEdit;
        private DevExpress.XtraEditors.CheckEdit ViernesCheckEdit;
        private DevExpress.XtraEditors.CheckEdit JuevesCheckEdit;
        private DevExpress.XtraEditors.CheckEdit MiercolesCheckEdit;
        private DevExpress.XtraEditors.CheckEdit MartesCheckEdit;
        private DevExpress.XtraEditors.CheckEdit LunesCheckEdit;
        private DevExpress.XtraEditors.CheckEdit TodoscheckEdit;
        private DevExpress.XtraEditors.LabelControl labelControl2;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        private DevExpress.XtraEditors.GroupControl groupControl3;
        private DevExpress.XtraEditors.LabelControl labelControl3;
        private DevExpress.XtraEditors.LabelControl labelControl4;
        private DevExpress.XtraEditors.SpinEdit speIntervalTask;
        private DevExpress.XtraEditors.LabelControl labelControl5;

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANP100015));
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.GuardarBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.LargeImageCollection = new DevExpress.Utils.ImageCollection(this.components);
            this.groupControl1 = new DevExpress.XtraEditors.GroupControl();
            this.DomingoCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.SabadoCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ViernesCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.JuevesCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.MiercolesCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.MartesCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.LunesCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.TodoscheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.groupControl2 = new DevExpress.XtraEditors.GroupControl();
            this.HoraTimeEdit = new DevExpress.XtraEditors.TimeEdit();
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.labelControl2 = new DevExpress.XtraEditors.LabelControl();
            this.groupControl3 = new DevExpress.XtraEditors.GroupControl();
            this.labelControl4 = new DevExpress.XtraEditors.LabelControl();
            this.speIntervalTask = new DevExpress.XtraEditors.SpinEdit();
            this.labelControl3 = new DevExpress.XtraEditors.LabelControl();
            this.labelControl5 = new DevExpress.XtraEditors.LabelControl();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).BeginInit();
            this.groupControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.DomingoCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SabadoCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ViernesCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.JuevesCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MiercolesCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MartesCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LunesCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TodoscheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl2)).BeginInit();
            this.groupControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.HoraTimeEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl3)).BeginInit();
            this.groupControl3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.speIntervalTask.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.GuardarBarButtonItem});
            this.RibbonControl.LargeImages = this.LargeImageCollection;
            this.RibbonControl.MaxItemId = 10;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.Size = new System.Drawing.Size(472, 131);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.labelControl5);
            this.ClientPanel.Controls.Add(this.groupControl3);
            this.ClientPanel.Controls.Add(this.labelControl2);
            this.ClientPanel.Controls.Add(this.labelControl1);
            this.ClientPanel.Controls.Add(this.groupControl2);
            this.ClientPanel.Controls.Add(this.groupControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 131);
            this.ClientPanel.Size = new System.Drawing.Size(472, 230);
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
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Opciones";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.GuardarBarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Opciones";
            // 
            // GuardarBarButtonItem
            // 
            this.GuardarBarButtonItem.Caption = "Guardar";
            this.GuardarBarButtonItem.Id = 9;
            this.GuardarBarButtonItem.LargeImageIndex = 4;
            this.GuardarBarButtonItem.Name = "GuardarBarButtonItem";
            this.GuardarBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.GuardarBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.GuardarBarButtonItem_ItemClick);
            // 
            // LargeImageCollection
            // 
            this.LargeImageCollection.ImageSize = new System.Drawing.Size(32, 32);
            this.LargeImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("LargeImageCollection.ImageStream")));
            this.LargeImageCollection.Images.SetKeyName(0, "Document 2 Search.png");
            this.LargeImageCollection.Images.SetKeyName(1, "Documents Configuration.png");
            this.LargeImageCollection.Images.SetKeyName(2, "Configuration_Wizard.png");
            this.LargeImageCollection.Images.SetKeyName(3, "Reports-icon.png");
            this.LargeImageCollection.Images.SetKeyName(4, "Save-icon.png");
            this.LargeImageCollection.Images.SetKeyName(5, "iniciar.png");
            // 
            // groupControl1
            // 
            this.groupControl1.Controls.Add(this.DomingoCheckEdit);
            this.groupControl1.Controls.Add(this.SabadoCheckEdit);
            this.groupControl1.Controls.Add(this.ViernesCheckEdit);
            this.groupControl1.Controls.Add(this.JuevesCheckEdit);
            this.groupControl1.Controls.Add(this.MiercolesCheckEdit);
            this.groupControl1.Controls.Add(this.MartesCheckEdit);
            this.groupControl1.Controls.Add(this.LunesCheckEdit);
            this.groupControl1.Controls.Add(this.TodoscheckEdit);
            this.groupControl1.Location = new System.Drawing.Point(12, 39);
            this.groupControl1.Name = "groupControl1";
            this.groupControl1.Size = new System.Drawing.Size(205, 168);
            this.groupControl1.TabIndex = 0;
            this.groupControl1.Text = "Dias";
            // 
            // DomingoCheckEdit
            // 
            this.DomingoCheckEdit.Location = new System.Drawing.Point(128, 110);
            this.DomingoCheckEdit.MenuManager = this.RibbonControl;
            this.DomingoCheckEdit.Name = "DomingoCheckEdit";
            this.DomingoCheckEdit.Properties.Caption = "Domingo";
            this.DomingoCheckEdit.Size = new System.Drawing.Size(75, 19);
            this.DomingoCheckEdit.TabIndex = 7;
            // 
            // SabadoCheckEdit
            // 
            this.SabadoCheckEdit.Location = new System.Drawing.Point(128, 83);
            this.SabadoCheckEdit.MenuManager = this.RibbonControl;
            this.SabadoCheckEdit.Name = "SabadoCheckEdit";
            this.SabadoCheckEdit.Properties.Caption = "Sabado";
            this.SabadoCheckEdit.Size = new System.Drawing.Size(75, 19);
            this.SabadoCheckEdit.TabIndex = 6;
            // 
            // ViernesCheckEdit
            // 
            this.ViernesCheckEdit.Location = new System.Drawing.Point(128, 58);
            this.ViernesCheckEdit.MenuManager = this.RibbonControl;
            this.ViernesCheckEdit.Name = "ViernesCheckEdit";
            this.ViernesCheckEdit.Properties.Caption = "Viernes";
            this.ViernesCheckEdit.Size = new System.Drawing.Size(75, 19);
            this.ViernesCheckEdit.TabIndex = 5;
            // 
            // JuevesCheckEdit
            // 
            this.JuevesCheckEdit.Location = new System.Drawing.Point(8, 135);
            this.JuevesCheckEdit.MenuManager = this.RibbonControl;
            this.JuevesCheckEdit.Name = "JuevesCheckEdit";
            this.JuevesCheckEdit.Properties.Caption = "Jueves";
            this.JuevesCheckEdit.Size = new System.Drawing.Size(75, 19);
            this.JuevesCheckEdit.TabIndex = 4;
            // 
            // MiercolesCheckEdit
            // 
            this.MiercolesCheckEdit.Location = new System.Drawing.Point(8, 110);
            this.MiercolesCheckEdit.MenuManager = this.RibbonControl;
            this.MiercolesCheckEdit.Name = "MiercolesCheckEdit";
            this.MiercolesCheckEdit.Properties.Caption = "Miercoles";
            this.MiercolesCheckEdit.Size = new System.Drawing.Size(75, 19);
            this.MiercolesCheckEdit.TabIndex = 3;
            // 
            // MartesCheckEdit
            // 
            this.MartesCheckEdit.Location = new System.Drawing.Point(9, 84);
            this.MartesCheckEdit.MenuManager = this.RibbonControl;
            this.MartesCheckEdit.Name = "MartesCheckEdit";
            this.MartesCheckEdit.Properties.Caption = "Martes";
            this.MartesCheckEdit.Size = new System.Drawing.Size(75, 19);
            this.MartesCheckEdit.TabIndex = 2;
            // 
            // LunesCheckEdit
            // 
            this.LunesCheckEdit.Location = new System.Drawing.Point(8, 58);
            this.LunesCheckEdit.MenuManager = this.RibbonControl;
            this.LunesCheckEdit.Name = "LunesCheckEdit";
            this.LunesCheckEdit.Properties.Caption = "Lunes";
            this.LunesCheckEdit.Size = new System.Drawing.Size(75, 19);
            this.LunesCheckEdit.TabIndex = 1;
            // 
            // TodoscheckEdit
            // 
            this.TodoscheckEdit.Location = new System.Drawing.Point(8, 33);
            this.TodoscheckEdit.MenuManager = this.RibbonControl;
            this.TodoscheckEdit.Name = "TodoscheckEdit";
            this.TodoscheckEdit.Properties.Caption = "Todos los Dias";
            this.TodoscheckEdit.Size = new System.Drawing.Size(104, 19);
            this.TodoscheckEdit.TabIndex = 0;
            this.TodoscheckEdit.CheckedChanged += new System.EventHandler(this.TodoscheckEdit_CheckedChanged);
            // 
            // groupControl2
            // 
            this.groupControl2.Controls.Add(this.HoraTimeEdit);
            this.groupControl2.Location = new System.Drawing.Point(252, 39);
            this.groupControl2.Name = "groupControl2";
            this.groupControl2.Size = new System.Drawing.Size(113, 62);
            this.groupControl2.TabIndex = 9;
            this.groupControl2.Text = "Hora";
            // 
            // HoraTimeEdit
            // 
            this.HoraTimeEdit.EditValue = new System.DateTime(0L);
            this.HoraTimeEdit.Location = new System.Drawing.Point(5, 31);
            this.HoraTimeEdit.MenuManager = this.RibbonControl;
            this.HoraTimeEdit.Name = "HoraTimeEdit";
            this.HoraTimeEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.HoraTimeEdit.Size = new System.Drawing.Size(97, 20);
            this.HoraTimeEdit.TabIndex = 8;
            // 
            // labelControl1
            // 
            this.labelControl1.Location = new System.Drawing.Point(12, 7);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(209, 26);
            this.labelControl1.TabIndex = 10;
            this.labelControl1.Text = "Dias en los cuales se activará la importación\r\nautomática de comprobantes SAP y B2B";
            // 
            // labelControl2
            // 
            this.labelControl2.Location = new System.Drawing.Point(252, 7);
            this.labelControl2.Name = "labelControl2";
            this.labelControl2.Size = new System.Drawing.Size(202, 26);
            this.labelControl2.TabIndex = 11;
            this.labelControl2.Text = "Hora en la que se ejecutará la importación\r\n Automática SAP Y B2B";
            // 
            // groupControl3
            // 
            this.groupControl3.Controls.Add(this.labelControl4);
            this.groupControl3.Controls.Add(this.speIntervalTask);
            this.groupControl3.Controls.Add(this.labelControl3);
            this.groupControl3.Location = new System.Drawing.Point(252, 145);
            this.groupControl3.Name = "groupControl3";
            this.groupControl3.Size = new System.Drawing.Size(186, 62);
            this.groupControl3.TabIndex = 12;
            this.groupControl3.Text = "Intervalo";
            // 
            // labelControl4
            // 
            this.labelControl4.Location = new System.Drawing.Point(161, 33);
            this.labelControl4.Name = "labelControl4";
            this.labelControl4.Size = new System.Drawing.Size(20, 13);
            this.labelControl4.TabIndex = 15;
            this.labelControl4.Text = "Min.";
            // 
            // speIntervalTask
            // 
            this.speIntervalTask.EditValue = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.speIntervalTask.Location = new System.Drawing.Point(72, 30);
            this.speIntervalTask.MenuManager = this.RibbonControl;
            this.speIntervalTask.Name = "speIntervalTask";
            this.speIntervalTask.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.speIntervalTask.Properties.IsFloatValue = false;
            this.speIntervalTask.Properties.Mask.EditMask = "N00";
            this.speIntervalTask.Properties.MaxValue = new decimal(new int[] {
            720,
            0,
            0,
            0});
            this.speIntervalTask.Size = new System.Drawing.Size(83, 20);
            this.speIntervalTask.TabIndex = 14;
            this.speIntervalTask.ToolTip = "Realiza este proceso todos los días en el intervalo de tiempo especificado.";
            this.speIntervalTask.EditValueChanged += new System.EventHandler(this.speIntervalTask_EditValueChanged);
            // 
            // labelControl3
            // 
            this.labelControl3.Location = new System.Drawing.Point(5, 33);
            this.labelControl3.Name = "labelControl3";
            this.labelControl3.Size = new System.Drawing.Size(61, 13);
            this.labelControl3.TabIndex = 12;
            this.labelControl3.Text = "Repetir cada";
            // 
            // labelControl5
            // 
            this.labelControl5.Location = new System.Drawing.Point(252, 116);
            this.labelControl5.Name = "labelControl5";
            this.labelControl5.Size = new System.Drawing.Size(215, 26);
            this.labelControl5.TabIndex = 13;
            this.labelControl5.Text = "Intervalo de tiempo en el que se ejecutará la \r\nimportación Automática SAP Y B2B";
            // 
            // xANP100015
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(472, 392);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "xANP100015";
            this.Text = "Configuracion Automatica";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.xANP100015_FormClosing);
            this.Load += new System.EventHandler(this.xANP100015_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            this.ClientPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).EndInit();
            this.groupControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.DomingoCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SabadoCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ViernesCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.JuevesCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MiercolesCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MartesCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LunesCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TodoscheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl2)).EndInit();
            this.groupControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.HoraTimeEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl3)).EndInit();
            this.groupControl3.ResumeLayout(false);
            this.groupControl3.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.speIntervalTask.Properties)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
