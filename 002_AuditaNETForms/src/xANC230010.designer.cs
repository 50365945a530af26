using System.ComponentModel;
using System.Collections.Generic;
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;
namespace AuditaNET.Forms
{
    partial class xANC230010
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC230010));
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.FieldsGroupControl = new DevExpress.XtraEditors.GroupControl();
            this.FieldsListBoxControl = new DevExpress.XtraEditors.ListBoxControl();
            this.FormatGroupControl = new DevExpress.XtraEditors.GroupControl();
            this.FormatTextEdit = new DevExpress.XtraEditors.TextEdit();
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.GeneralRibbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.OpcionesRibbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.AceptarBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.FieldsGroupControl)).BeginInit();
            this.FieldsGroupControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.FieldsListBoxControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FormatGroupControl)).BeginInit();
            this.FormatGroupControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.FormatTextEdit.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.AceptarBarButtonItem});
            this.RibbonControl.MaxItemId = 10;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.GeneralRibbonPage});
            this.RibbonControl.Size = new System.Drawing.Size(480, 131);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.panelControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 131);
            this.ClientPanel.Size = new System.Drawing.Size(480, 460);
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
            // panelControl1
            // 
            this.panelControl1.Controls.Add(this.FieldsGroupControl);
            this.panelControl1.Controls.Add(this.FormatGroupControl);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelControl1.Location = new System.Drawing.Point(0, 0);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(480, 460);
            this.panelControl1.TabIndex = 0;
            // 
            // FieldsGroupControl
            // 
            this.FieldsGroupControl.Controls.Add(this.FieldsListBoxControl);
            this.FieldsGroupControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.FieldsGroupControl.Location = new System.Drawing.Point(2, 2);
            this.FieldsGroupControl.Name = "FieldsGroupControl";
            this.FieldsGroupControl.Size = new System.Drawing.Size(476, 356);
            this.FieldsGroupControl.TabIndex = 2;
            this.FieldsGroupControl.Text = "Campos Disponibles";
            // 
            // FieldsListBoxControl
            // 
            this.FieldsListBoxControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.FieldsListBoxControl.Location = new System.Drawing.Point(2, 21);
            this.FieldsListBoxControl.Name = "FieldsListBoxControl";
            this.FieldsListBoxControl.Size = new System.Drawing.Size(472, 333);
            this.FieldsListBoxControl.TabIndex = 0;
            this.FieldsListBoxControl.DoubleClick += new System.EventHandler(this.FieldsListBoxControl_DoubleClick);
            // 
            // FormatGroupControl
            // 
            this.FormatGroupControl.Controls.Add(this.labelControl1);
            this.FormatGroupControl.Controls.Add(this.FormatTextEdit);
            this.FormatGroupControl.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.FormatGroupControl.Location = new System.Drawing.Point(2, 358);
            this.FormatGroupControl.Name = "FormatGroupControl";
            this.FormatGroupControl.Size = new System.Drawing.Size(476, 100);
            this.FormatGroupControl.TabIndex = 1;
            this.FormatGroupControl.Text = "Formato";
            // 
            // FormatTextEdit
            // 
            this.FormatTextEdit.Dock = System.Windows.Forms.DockStyle.Top;
            this.FormatTextEdit.Location = new System.Drawing.Point(2, 21);
            this.FormatTextEdit.Name = "FormatTextEdit";
            this.FormatTextEdit.Size = new System.Drawing.Size(472, 20);
            this.FormatTextEdit.TabIndex = 0;
            // 
            // labelControl1
            // 
            this.labelControl1.Location = new System.Drawing.Point(10, 47);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(370, 26);
            this.labelControl1.TabIndex = 1;
            this.labelControl1.Text = "Haga doble clic sobre la lista para copiar al portapapeles el campo que desee.\r\nD" +
    "espués péguelo en la caja de texto.";
            // 
            // GeneralRibbonPage
            // 
            this.GeneralRibbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.OpcionesRibbonPageGroup});
            this.GeneralRibbonPage.Name = "GeneralRibbonPage";
            this.GeneralRibbonPage.Text = "General";
            // 
            // OpcionesRibbonPageGroup
            // 
            this.OpcionesRibbonPageGroup.ItemLinks.Add(this.AceptarBarButtonItem);
            this.OpcionesRibbonPageGroup.Name = "OpcionesRibbonPageGroup";
            this.OpcionesRibbonPageGroup.Text = "Opciones";
            // 
            // AceptarBarButtonItem
            // 
            this.AceptarBarButtonItem.Caption = "Aceptar";
            this.AceptarBarButtonItem.Id = 9;
            this.AceptarBarButtonItem.LargeGlyph = ((System.Drawing.Image)(resources.GetObject("AceptarBarButtonItem.LargeGlyph")));
            this.AceptarBarButtonItem.Name = "AceptarBarButtonItem";
            this.AceptarBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.AceptarBarButtonItem_ItemClick);
            // 
            // xANC230010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(480, 622);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "xANC230010";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Personalizar Nombres de Archivos";
            this.Load += new System.EventHandler(this.xANC230010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.FieldsGroupControl)).EndInit();
            this.FieldsGroupControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.FieldsListBoxControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FormatGroupControl)).EndInit();
            this.FormatGroupControl.ResumeLayout(false);
            this.FormatGroupControl.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.FormatTextEdit.Properties)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private DevExpress.XtraEditors.PanelControl panelControl1;
        private DevExpress.XtraEditors.GroupControl FieldsGroupControl;
        private DevExpress.XtraEditors.ListBoxControl FieldsListBoxControl;
        private DevExpress.XtraEditors.GroupControl FormatGroupControl;
        private DevExpress.XtraEditors.TextEdit FormatTextEdit;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        private DevExpress.XtraBars.BarButtonItem AceptarBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage GeneralRibbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup OpcionesRibbonPageGroup;
    }
}
