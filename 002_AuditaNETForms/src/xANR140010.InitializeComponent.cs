using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using LORVAVEX.EVRERA.Classes;
using System.Collections.Generic;
using DevExpress.XtraBars;
using DevExpress.Utils;

namespace AuditaNET.Forms
{
    partial class xANR140010
    {
        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            DevExpress.XtraEditors.Controls.EditorButtonImageOptions editorButtonImageOptions1 = new DevExpress.XtraEditors.Controls.EditorButtonImageOptions();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject1 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject2 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject3 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject4 = new DevExpress.Utils.SerializableAppearanceObject();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANR140010));
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.VistasPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ShowMonthViewbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ShowbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ShowMonthViewReceivedBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.HerramientasPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.PrintPreviewbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.Export2ExcelbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.aniobarEditItem = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemButtonEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit();
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.Año2ButtonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.LargeImageCollection = new DevExpress.Utils.ImageCollection(this.components);
            this.ResultpivotGridControl = new DevExpress.XtraPivotGrid.PivotGridControl();
            this.AniopivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.MespivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.OrigenpivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.TipoComprobantepivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.MetodoPagoPivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.AgrupacionpivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.ComprobantespivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.SubtotalpivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.IvapivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.TotalpivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.FuentepivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.FhaPagoRadioButton = new System.Windows.Forms.RadioButton();
            this.FhaEmisionRadioButton = new System.Windows.Forms.RadioButton();
            this.OrigenlabelControl = new DevExpress.XtraEditors.LabelControl();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemButtonEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Año2ButtonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ResultpivotGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.ShowMonthViewbarButtonItem,
            this.ShowbarButtonItem,
            this.PrintPreviewbarButtonItem,
            this.Export2ExcelbarButtonItem,
            this.aniobarEditItem,
            this.ShowMonthViewReceivedBarButtonItem});
            this.RibbonControl.LargeImages = this.LargeImageCollection;
            this.RibbonControl.MaxItemId = 15;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemButtonEdit1});
            this.RibbonControl.Size = new System.Drawing.Size(780, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.ResultpivotGridControl);
            this.ClientPanel.Controls.Add(this.panelControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(780, 418);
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
            this.VistasPageGroup,
            this.HerramientasPageGroup});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Resumen Anual";
            // 
            // VistasPageGroup
            // 
            this.VistasPageGroup.ItemLinks.Add(this.ShowMonthViewbarButtonItem);
            this.VistasPageGroup.ItemLinks.Add(this.ShowbarButtonItem);
            this.VistasPageGroup.ItemLinks.Add(this.ShowMonthViewReceivedBarButtonItem);
            this.VistasPageGroup.Name = "VistasPageGroup";
            this.VistasPageGroup.Text = "Vistas";
            // 
            // ShowMonthViewbarButtonItem
            // 
            this.ShowMonthViewbarButtonItem.Caption = "Vista Mensual de Emitidos";
            this.ShowMonthViewbarButtonItem.Id = 9;
            this.ShowMonthViewbarButtonItem.ImageOptions.LargeImageIndex = 6;
            this.ShowMonthViewbarButtonItem.Name = "ShowMonthViewbarButtonItem";
            this.ShowMonthViewbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ShowMonthViewbarButtonItem_ItemClick);
            // 
            // ShowbarButtonItem
            // 
            this.ShowbarButtonItem.Caption = "Mostrar Gráfica";
            this.ShowbarButtonItem.Id = 10;
            this.ShowbarButtonItem.ImageOptions.LargeImageIndex = 5;
            this.ShowbarButtonItem.Name = "ShowbarButtonItem";
            this.ShowbarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
            this.ShowbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ShowbarButtonItem_ItemClick);
            // 
            // ShowMonthViewReceivedBarButtonItem
            // 
            this.ShowMonthViewReceivedBarButtonItem.Caption = "Vista Mensual de Recibidos";
            this.ShowMonthViewReceivedBarButtonItem.Id = 14;
            this.ShowMonthViewReceivedBarButtonItem.ImageOptions.LargeImageIndex = 6;
            this.ShowMonthViewReceivedBarButtonItem.Name = "ShowMonthViewReceivedBarButtonItem";
            this.ShowMonthViewReceivedBarButtonItem.RibbonStyle = ((DevExpress.XtraBars.Ribbon.RibbonItemStyles)(DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large));
            this.ShowMonthViewReceivedBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ShowMonthViewReceivedBarButtonItem_ItemClick);
            // 
            // HerramientasPageGroup
            // 
            this.HerramientasPageGroup.ItemLinks.Add(this.PrintPreviewbarButtonItem);
            this.HerramientasPageGroup.ItemLinks.Add(this.Export2ExcelbarButtonItem);
            this.HerramientasPageGroup.Name = "HerramientasPageGroup";
            this.HerramientasPageGroup.Text = "Herramientas";
            // 
            // PrintPreviewbarButtonItem
            // 
            this.PrintPreviewbarButtonItem.Caption = "Vista Previa";
            this.PrintPreviewbarButtonItem.Id = 11;
            this.PrintPreviewbarButtonItem.ImageOptions.LargeImageIndex = 2;
            this.PrintPreviewbarButtonItem.Name = "PrintPreviewbarButtonItem";
            this.PrintPreviewbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.PrintPreviewbarButtonItem_ItemClick);
            // 
            // Export2ExcelbarButtonItem
            // 
            this.Export2ExcelbarButtonItem.Caption = "Exportar a Excel";
            this.Export2ExcelbarButtonItem.Id = 12;
            this.Export2ExcelbarButtonItem.ImageOptions.LargeImageIndex = 1;
            this.Export2ExcelbarButtonItem.Name = "Export2ExcelbarButtonItem";
            this.Export2ExcelbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.Export2ExcelbarButtonItem_ItemClick);
            // 
            // aniobarEditItem
            // 
            this.aniobarEditItem.Caption = "Año:";
            this.aniobarEditItem.Edit = this.repositoryItemButtonEdit1;
            this.aniobarEditItem.Id = 13;
            this.aniobarEditItem.Name = "aniobarEditItem";
            // 
            // repositoryItemButtonEdit1
            // 
            this.repositoryItemButtonEdit1.AutoHeight = false;
            this.repositoryItemButtonEdit1.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.repositoryItemButtonEdit1.Name = "repositoryItemButtonEdit1";
            // 
            // labelControl1
            // 
            this.labelControl1.Location = new System.Drawing.Point(224, 12);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(23, 13);
            this.labelControl1.TabIndex = 9;
            this.labelControl1.Text = "Año:";
            // 
            // Año2ButtonEdit
            // 
            this.Año2ButtonEdit.Location = new System.Drawing.Point(253, 8);
            this.Año2ButtonEdit.MenuManager = this.RibbonControl;
            this.Año2ButtonEdit.Name = "Año2ButtonEdit";
            editorButtonImageOptions1.Image = global::AuditaNET.Properties.Resources.Search;
            this.Año2ButtonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, true, true, false, editorButtonImageOptions1, new DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), serializableAppearanceObject1, serializableAppearanceObject2, serializableAppearanceObject3, serializableAppearanceObject4, "", null, null, DevExpress.Utils.ToolTipAnchor.Default)});
            this.Año2ButtonEdit.Size = new System.Drawing.Size(129, 22);
            this.Año2ButtonEdit.TabIndex = 10;
            this.Año2ButtonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.Año2ButtonEdit_ButtonClick);
            // 
            // LargeImageCollection
            // 
            this.LargeImageCollection.ImageSize = new System.Drawing.Size(32, 32);
            this.LargeImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("LargeImageCollection.ImageStream")));
            this.LargeImageCollection.Images.SetKeyName(0, "Save.png");
            this.LargeImageCollection.Images.SetKeyName(1, "Excel.png");
            this.LargeImageCollection.Images.SetKeyName(2, "Printer.png");
            this.LargeImageCollection.Images.SetKeyName(3, "Search.png");
            this.LargeImageCollection.Images.SetKeyName(4, "Filter.png");
            this.LargeImageCollection.Images.SetKeyName(5, "1416879282_Mac_Chart-128.png");
            this.LargeImageCollection.Images.SetKeyName(6, "1416982887_Calender_Month.png");
            // 
            // ResultpivotGridControl
            // 
            this.ResultpivotGridControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ResultpivotGridControl.Fields.AddRange(new DevExpress.XtraPivotGrid.PivotGridField[] {
            this.AniopivotGridField,
            this.MespivotGridField,
            this.OrigenpivotGridField,
            this.TipoComprobantepivotGridField,
            this.MetodoPagoPivotGridField,
            this.AgrupacionpivotGridField,
            this.ComprobantespivotGridField,
            this.SubtotalpivotGridField,
            this.IvapivotGridField,
            this.TotalpivotGridField,
            this.FuentepivotGridField});
            this.ResultpivotGridControl.Location = new System.Drawing.Point(0, 36);
            this.ResultpivotGridControl.Name = "ResultpivotGridControl";
            this.ResultpivotGridControl.OptionsView.ShowColumnTotals = false;
            this.ResultpivotGridControl.Size = new System.Drawing.Size(780, 382);
            this.ResultpivotGridControl.TabIndex = 11;
            this.ResultpivotGridControl.CustomDrawCell += new DevExpress.XtraPivotGrid.PivotCustomDrawCellEventHandler(this.ResultpivotGridControl_CustomDrawCell);
            // 
            // AniopivotGridField
            // 
            this.AniopivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.ColumnArea;
            this.AniopivotGridField.AreaIndex = 0;
            this.AniopivotGridField.Caption = "Año";
            this.AniopivotGridField.FieldName = "Anio";
            this.AniopivotGridField.Name = "AniopivotGridField";
            this.AniopivotGridField.Options.AllowEdit = false;
            this.AniopivotGridField.Options.ReadOnly = true;
            // 
            // MespivotGridField
            // 
            this.MespivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.ColumnArea;
            this.MespivotGridField.AreaIndex = 1;
            this.MespivotGridField.Caption = "Mes";
            this.MespivotGridField.FieldName = "Mes";
            this.MespivotGridField.Name = "MespivotGridField";
            this.MespivotGridField.Options.AllowEdit = false;
            this.MespivotGridField.Options.ReadOnly = true;
            // 
            // OrigenpivotGridField
            // 
            this.OrigenpivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.OrigenpivotGridField.AreaIndex = 0;
            this.OrigenpivotGridField.Caption = "Origen";
            this.OrigenpivotGridField.FieldName = "Origen";
            this.OrigenpivotGridField.Name = "OrigenpivotGridField";
            this.OrigenpivotGridField.Options.AllowEdit = false;
            this.OrigenpivotGridField.Options.ReadOnly = true;
            // 
            // TipoComprobantepivotGridField
            // 
            this.TipoComprobantepivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.TipoComprobantepivotGridField.AreaIndex = 1;
            this.TipoComprobantepivotGridField.Caption = "TipoComprobante";
            this.TipoComprobantepivotGridField.FieldName = "TipoComprobante";
            this.TipoComprobantepivotGridField.Name = "TipoComprobantepivotGridField";
            this.TipoComprobantepivotGridField.Options.AllowEdit = false;
            this.TipoComprobantepivotGridField.Options.ReadOnly = true;
            // 
            // MetodoPagoPivotGridField
            // 
            this.MetodoPagoPivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.MetodoPagoPivotGridField.AreaIndex = 2;
            this.MetodoPagoPivotGridField.Caption = "MétodoPago";
            this.MetodoPagoPivotGridField.FieldName = "MetodoPago";
            this.MetodoPagoPivotGridField.Name = "MetodoPagoPivotGridField";
            // 
            // AgrupacionpivotGridField
            // 
            this.AgrupacionpivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.AgrupacionpivotGridField.AreaIndex = 3;
            this.AgrupacionpivotGridField.Caption = "Agrupación";
            this.AgrupacionpivotGridField.FieldName = "Agrupacion";
            this.AgrupacionpivotGridField.Name = "AgrupacionpivotGridField";
            this.AgrupacionpivotGridField.Options.AllowEdit = false;
            this.AgrupacionpivotGridField.Options.ReadOnly = true;
            // 
            // ComprobantespivotGridField
            // 
            this.ComprobantespivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.ComprobantespivotGridField.AreaIndex = 0;
            this.ComprobantespivotGridField.Caption = "Comprobantes";
            this.ComprobantespivotGridField.CellFormat.FormatString = "{0:N0}";
            this.ComprobantespivotGridField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.ComprobantespivotGridField.FieldName = "Comprobantes";
            this.ComprobantespivotGridField.Name = "ComprobantespivotGridField";
            this.ComprobantespivotGridField.Options.AllowEdit = false;
            this.ComprobantespivotGridField.Options.ReadOnly = true;
            // 
            // SubtotalpivotGridField
            // 
            this.SubtotalpivotGridField.AreaIndex = 0;
            this.SubtotalpivotGridField.Caption = "SubTotal";
            this.SubtotalpivotGridField.CellFormat.FormatString = "{0:c2}";
            this.SubtotalpivotGridField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.SubtotalpivotGridField.FieldName = "SubTotal";
            this.SubtotalpivotGridField.Name = "SubtotalpivotGridField";
            // 
            // IvapivotGridField
            // 
            this.IvapivotGridField.AreaIndex = 1;
            this.IvapivotGridField.Caption = "IVA";
            this.IvapivotGridField.CellFormat.FormatString = "{0:c2}";
            this.IvapivotGridField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.IvapivotGridField.FieldName = "Iva";
            this.IvapivotGridField.Name = "IvapivotGridField";
            this.IvapivotGridField.Options.AllowEdit = false;
            this.IvapivotGridField.Options.ReadOnly = true;
            // 
            // TotalpivotGridField
            // 
            this.TotalpivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.TotalpivotGridField.AreaIndex = 1;
            this.TotalpivotGridField.Caption = "Total";
            this.TotalpivotGridField.CellFormat.FormatString = "{0:c2}";
            this.TotalpivotGridField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.TotalpivotGridField.FieldName = "Total";
            this.TotalpivotGridField.Name = "TotalpivotGridField";
            this.TotalpivotGridField.Options.AllowEdit = false;
            this.TotalpivotGridField.Options.ReadOnly = true;
            // 
            // FuentepivotGridField
            // 
            this.FuentepivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.ColumnArea;
            this.FuentepivotGridField.AreaIndex = 2;
            this.FuentepivotGridField.Caption = "Fuente";
            this.FuentepivotGridField.FieldName = "Fuente";
            this.FuentepivotGridField.Name = "FuentepivotGridField";
            this.FuentepivotGridField.Options.AllowEdit = false;
            this.FuentepivotGridField.Options.ReadOnly = true;
            // 
            // panelControl1
            // 
            this.panelControl1.Controls.Add(this.FhaPagoRadioButton);
            this.panelControl1.Controls.Add(this.FhaEmisionRadioButton);
            this.panelControl1.Controls.Add(this.OrigenlabelControl);
            this.panelControl1.Controls.Add(this.labelControl1);
            this.panelControl1.Controls.Add(this.Año2ButtonEdit);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelControl1.Location = new System.Drawing.Point(0, 0);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(780, 36);
            this.panelControl1.TabIndex = 12;
            // 
            // FhaPagoRadioButton
            // 
            this.FhaPagoRadioButton.AutoSize = true;
            this.FhaPagoRadioButton.Location = new System.Drawing.Point(103, 10);
            this.FhaPagoRadioButton.Name = "FhaPagoRadioButton";
            this.FhaPagoRadioButton.Size = new System.Drawing.Size(81, 17);
            this.FhaPagoRadioButton.TabIndex = 13;
            this.FhaPagoRadioButton.Text = "Fecha Pago";
            this.FhaPagoRadioButton.UseVisualStyleBackColor = true;
            // 
            // FhaEmisionRadioButton
            // 
            this.FhaEmisionRadioButton.AutoSize = true;
            this.FhaEmisionRadioButton.Checked = true;
            this.FhaEmisionRadioButton.Location = new System.Drawing.Point(5, 10);
            this.FhaEmisionRadioButton.Name = "FhaEmisionRadioButton";
            this.FhaEmisionRadioButton.Size = new System.Drawing.Size(92, 17);
            this.FhaEmisionRadioButton.TabIndex = 12;
            this.FhaEmisionRadioButton.TabStop = true;
            this.FhaEmisionRadioButton.Text = "Fecha Emisión";
            this.FhaEmisionRadioButton.UseVisualStyleBackColor = true;
            // 
            // OrigenlabelControl
            // 
            this.OrigenlabelControl.Location = new System.Drawing.Point(408, 12);
            this.OrigenlabelControl.Name = "OrigenlabelControl";
            this.OrigenlabelControl.Size = new System.Drawing.Size(0, 13);
            this.OrigenlabelControl.TabIndex = 11;
            // 
            // xANR140010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(780, 579);
            this.Name = "xANR140010";
            this.Text = "Resumen de pagos anual SAT";
            this.Load += new System.EventHandler(this.xANR100010_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.xANR140010_FormClosing);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemButtonEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Año2ButtonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ResultpivotGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            this.panelControl1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
