namespace AuditaNET.Forms.SATWSProcess
{
    partial class xANC370010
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC370010));
            this.panel1 = new System.Windows.Forms.Panel();
            this.ResultgridControl = new DevExpress.XtraGrid.GridControl();
            this.ResultgridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.UUIDgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCEmisorgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RazonSocialEmisorgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCReceptorgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RazonSocialReceptorgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechadeEmisiongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechadeTimbradogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TotalgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.OrigengridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TipoComprobantegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemTextEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemTextEdit();
            this.EstadogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit3 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.DescargadogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.ImportadogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit2 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.ResultadogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.pnlReporteResultados = new System.Windows.Forms.Panel();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.EstadoVGridControl = new DevExpress.XtraVerticalGrid.VGridControl();
            this.MsjvGridControl = new DevExpress.XtraVerticalGrid.VGridControl();
            this.ProcesovGridControl = new DevExpress.XtraVerticalGrid.VGridControl();
            this.ResultadosvGridControl = new DevExpress.XtraVerticalGrid.VGridControl();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ResultgridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ResultgridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).BeginInit();
            this.pnlReporteResultados.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.EstadoVGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MsjvGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProcesovGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ResultadosvGridControl)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Size = new System.Drawing.Size(790, 49);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.panel1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 49);
            this.ClientPanel.Size = new System.Drawing.Size(790, 519);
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
            // panel1
            // 
            this.panel1.Controls.Add(this.ResultgridControl);
            this.panel1.Controls.Add(this.pnlReporteResultados);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(790, 519);
            this.panel1.TabIndex = 2;
            // 
            // ResultgridControl
            // 
            this.ResultgridControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ResultgridControl.Location = new System.Drawing.Point(0, 113);
            this.ResultgridControl.MainView = this.ResultgridView;
            this.ResultgridControl.Name = "ResultgridControl";
            this.ResultgridControl.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemCheckEdit1,
            this.repositoryItemCheckEdit2,
            this.repositoryItemTextEdit1,
            this.repositoryItemCheckEdit3});
            this.ResultgridControl.Size = new System.Drawing.Size(790, 406);
            this.ResultgridControl.TabIndex = 0;
            this.ResultgridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.ResultgridView});
            // 
            // ResultgridView
            // 
            this.ResultgridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.UUIDgridColumn,
            this.RFCEmisorgridColumn,
            this.RazonSocialEmisorgridColumn,
            this.RFCReceptorgridColumn,
            this.RazonSocialReceptorgridColumn,
            this.FechadeEmisiongridColumn,
            this.FechadeTimbradogridColumn,
            this.TotalgridColumn,
            this.OrigengridColumn,
            this.TipoComprobantegridColumn,
            this.EstadogridColumn,
            this.DescargadogridColumn,
            this.ImportadogridColumn,
            this.ResultadogridColumn});
            this.ResultgridView.GridControl = this.ResultgridControl;
            this.ResultgridView.GroupPanelText = "Arrastra una columna aqui para agrupar en base a esa columna.";
            this.ResultgridView.Name = "ResultgridView";
            this.ResultgridView.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.False;
            this.ResultgridView.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.False;
            this.ResultgridView.OptionsBehavior.Editable = false;
            this.ResultgridView.OptionsBehavior.ReadOnly = true;
            this.ResultgridView.OptionsPrint.AutoWidth = false;
            this.ResultgridView.OptionsView.AutoCalcPreviewLineCount = true;
            this.ResultgridView.OptionsView.ColumnAutoWidth = false;
            this.ResultgridView.OptionsView.ShowFooter = true;
            this.ResultgridView.OptionsView.ShowPreview = true;
            this.ResultgridView.PreviewFieldName = "Resultado";
            // 
            // UUIDgridColumn
            // 
            this.UUIDgridColumn.Caption = "UUID";
            this.UUIDgridColumn.FieldName = "UUID";
            this.UUIDgridColumn.Name = "UUIDgridColumn";
            this.UUIDgridColumn.Visible = true;
            this.UUIDgridColumn.VisibleIndex = 0;
            this.UUIDgridColumn.Width = 120;
            // 
            // RFCEmisorgridColumn
            // 
            this.RFCEmisorgridColumn.Caption = "RFC Emisor";
            this.RFCEmisorgridColumn.FieldName = "RFCEmisor";
            this.RFCEmisorgridColumn.Name = "RFCEmisorgridColumn";
            this.RFCEmisorgridColumn.Visible = true;
            this.RFCEmisorgridColumn.VisibleIndex = 1;
            // 
            // RazonSocialEmisorgridColumn
            // 
            this.RazonSocialEmisorgridColumn.Caption = "Razón Social Emisor";
            this.RazonSocialEmisorgridColumn.FieldName = "RazonSocialEmisor";
            this.RazonSocialEmisorgridColumn.Name = "RazonSocialEmisorgridColumn";
            this.RazonSocialEmisorgridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "RazonSocialEmisor", "Registros {0}")});
            this.RazonSocialEmisorgridColumn.Visible = true;
            this.RazonSocialEmisorgridColumn.VisibleIndex = 2;
            this.RazonSocialEmisorgridColumn.Width = 255;
            // 
            // RFCReceptorgridColumn
            // 
            this.RFCReceptorgridColumn.Caption = "RFC Receptor";
            this.RFCReceptorgridColumn.FieldName = "RFCReceptor";
            this.RFCReceptorgridColumn.Name = "RFCReceptorgridColumn";
            this.RFCReceptorgridColumn.Visible = true;
            this.RFCReceptorgridColumn.VisibleIndex = 3;
            // 
            // RazonSocialReceptorgridColumn
            // 
            this.RazonSocialReceptorgridColumn.Caption = "Razón Social Receptor";
            this.RazonSocialReceptorgridColumn.FieldName = "RazonSocialReceptor";
            this.RazonSocialReceptorgridColumn.Name = "RazonSocialReceptorgridColumn";
            this.RazonSocialReceptorgridColumn.Visible = true;
            this.RazonSocialReceptorgridColumn.VisibleIndex = 4;
            this.RazonSocialReceptorgridColumn.Width = 255;
            // 
            // FechadeEmisiongridColumn
            // 
            this.FechadeEmisiongridColumn.Caption = "Fecha de Emisión";
            this.FechadeEmisiongridColumn.FieldName = "FechaEmision";
            this.FechadeEmisiongridColumn.Name = "FechadeEmisiongridColumn";
            this.FechadeEmisiongridColumn.Visible = true;
            this.FechadeEmisiongridColumn.VisibleIndex = 5;
            // 
            // FechadeTimbradogridColumn
            // 
            this.FechadeTimbradogridColumn.Caption = "Fecha de Timbrado";
            this.FechadeTimbradogridColumn.FieldName = "FechaTimbrado";
            this.FechadeTimbradogridColumn.Name = "FechadeTimbradogridColumn";
            this.FechadeTimbradogridColumn.Visible = true;
            this.FechadeTimbradogridColumn.VisibleIndex = 6;
            // 
            // TotalgridColumn
            // 
            this.TotalgridColumn.Caption = "Total";
            this.TotalgridColumn.DisplayFormat.FormatString = "{0:c2}";
            this.TotalgridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.TotalgridColumn.FieldName = "Total";
            this.TotalgridColumn.Name = "TotalgridColumn";
            this.TotalgridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", "{0:c2}")});
            this.TotalgridColumn.Visible = true;
            this.TotalgridColumn.VisibleIndex = 7;
            // 
            // OrigengridColumn
            // 
            this.OrigengridColumn.Caption = "Origen";
            this.OrigengridColumn.FieldName = "Origen";
            this.OrigengridColumn.Name = "OrigengridColumn";
            this.OrigengridColumn.Visible = true;
            this.OrigengridColumn.VisibleIndex = 8;
            // 
            // TipoComprobantegridColumn
            // 
            this.TipoComprobantegridColumn.Caption = "Tipo Comprobante";
            this.TipoComprobantegridColumn.ColumnEdit = this.repositoryItemTextEdit1;
            this.TipoComprobantegridColumn.FieldName = "TipoComprobante";
            this.TipoComprobantegridColumn.Name = "TipoComprobantegridColumn";
            this.TipoComprobantegridColumn.Visible = true;
            this.TipoComprobantegridColumn.VisibleIndex = 9;
            // 
            // repositoryItemTextEdit1
            // 
            this.repositoryItemTextEdit1.AutoHeight = false;
            this.repositoryItemTextEdit1.CharacterCasing = System.Windows.Forms.CharacterCasing.Lower;
            this.repositoryItemTextEdit1.Name = "repositoryItemTextEdit1";
            // 
            // EstadogridColumn
            // 
            this.EstadogridColumn.Caption = "Cancelado";
            this.EstadogridColumn.ColumnEdit = this.repositoryItemCheckEdit3;
            this.EstadogridColumn.FieldName = "Estado";
            this.EstadogridColumn.Name = "EstadogridColumn";
            this.EstadogridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Estado", "{0:N0}")});
            this.EstadogridColumn.Visible = true;
            this.EstadogridColumn.VisibleIndex = 10;
            // 
            // repositoryItemCheckEdit3
            // 
            this.repositoryItemCheckEdit3.AutoHeight = false;
            this.repositoryItemCheckEdit3.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined;
            this.repositoryItemCheckEdit3.ImageOptions.ImageChecked = global::AuditaNET.Properties.Resources.Symbol_Check;
            this.repositoryItemCheckEdit3.ImageOptions.ImageUnchecked = global::AuditaNET.Properties.Resources.Symbol_Delete_12x12;
            this.repositoryItemCheckEdit3.Name = "repositoryItemCheckEdit3";
            this.repositoryItemCheckEdit3.ValueChecked = 0D;
            this.repositoryItemCheckEdit3.ValueUnchecked = 1D;
            // 
            // DescargadogridColumn
            // 
            this.DescargadogridColumn.Caption = "Descargado";
            this.DescargadogridColumn.ColumnEdit = this.repositoryItemCheckEdit1;
            this.DescargadogridColumn.FieldName = "Descargado";
            this.DescargadogridColumn.Name = "DescargadogridColumn";
            this.DescargadogridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Descargado", "{0:N0}")});
            this.DescargadogridColumn.Visible = true;
            this.DescargadogridColumn.VisibleIndex = 11;
            // 
            // repositoryItemCheckEdit1
            // 
            this.repositoryItemCheckEdit1.AutoHeight = false;
            this.repositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined;
            this.repositoryItemCheckEdit1.ImageOptions.ImageChecked = global::AuditaNET.Properties.Resources.Symbol_Check;
            this.repositoryItemCheckEdit1.ImageOptions.ImageUnchecked = global::AuditaNET.Properties.Resources.Symbol_Delete_12x12;
            this.repositoryItemCheckEdit1.Name = "repositoryItemCheckEdit1";
            this.repositoryItemCheckEdit1.ValueChecked = 1;
            this.repositoryItemCheckEdit1.ValueUnchecked = 0;
            // 
            // ImportadogridColumn
            // 
            this.ImportadogridColumn.Caption = "Importado";
            this.ImportadogridColumn.ColumnEdit = this.repositoryItemCheckEdit2;
            this.ImportadogridColumn.FieldName = "Importado";
            this.ImportadogridColumn.Name = "ImportadogridColumn";
            this.ImportadogridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Importado", "{0:N0}")});
            this.ImportadogridColumn.Visible = true;
            this.ImportadogridColumn.VisibleIndex = 12;
            // 
            // repositoryItemCheckEdit2
            // 
            this.repositoryItemCheckEdit2.AutoHeight = false;
            this.repositoryItemCheckEdit2.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined;
            this.repositoryItemCheckEdit2.ImageOptions.ImageChecked = global::AuditaNET.Properties.Resources.Symbol_Check;
            this.repositoryItemCheckEdit2.ImageOptions.ImageUnchecked = global::AuditaNET.Properties.Resources.Symbol_Delete_12x12;
            this.repositoryItemCheckEdit2.Name = "repositoryItemCheckEdit2";
            this.repositoryItemCheckEdit2.ValueChecked = 1;
            this.repositoryItemCheckEdit2.ValueUnchecked = 0;
            // 
            // ResultadogridColumn
            // 
            this.ResultadogridColumn.Caption = "Resultado";
            this.ResultadogridColumn.FieldName = "Resultado";
            this.ResultadogridColumn.Name = "ResultadogridColumn";
            this.ResultadogridColumn.Visible = true;
            this.ResultadogridColumn.VisibleIndex = 13;
            this.ResultadogridColumn.Width = 255;
            // 
            // pnlReporteResultados
            // 
            this.pnlReporteResultados.BackColor = System.Drawing.Color.WhiteSmoke;
            this.pnlReporteResultados.Controls.Add(this.tableLayoutPanel1);
            this.pnlReporteResultados.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlReporteResultados.Font = new System.Drawing.Font("Tahoma", 12F);
            this.pnlReporteResultados.Location = new System.Drawing.Point(0, 0);
            this.pnlReporteResultados.Name = "pnlReporteResultados";
            this.pnlReporteResultados.Size = new System.Drawing.Size(790, 113);
            this.pnlReporteResultados.TabIndex = 0;
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 4;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25F));
            this.tableLayoutPanel1.Controls.Add(this.EstadoVGridControl, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.MsjvGridControl, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.ProcesovGridControl, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.ResultadosvGridControl, 0, 0);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 1;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(790, 113);
            this.tableLayoutPanel1.TabIndex = 2;
            // 
            // EstadoVGridControl
            // 
            this.EstadoVGridControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.EstadoVGridControl.LayoutStyle = DevExpress.XtraVerticalGrid.LayoutViewStyle.MultiRecordView;
            this.EstadoVGridControl.Location = new System.Drawing.Point(397, 3);
            this.EstadoVGridControl.Name = "EstadoVGridControl";
            this.EstadoVGridControl.OptionsView.AutoScaleBands = true;
            this.EstadoVGridControl.OptionsView.FixRowHeaderPanelWidth = true;
            this.EstadoVGridControl.OptionsView.LevelIndent = 2;
            this.EstadoVGridControl.RecordWidth = 95;
            this.EstadoVGridControl.RowHeaderWidth = 105;
            this.EstadoVGridControl.Size = new System.Drawing.Size(191, 107);
            this.EstadoVGridControl.TabIndex = 1;
            // 
            // MsjvGridControl
            // 
            this.MsjvGridControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.MsjvGridControl.LayoutStyle = DevExpress.XtraVerticalGrid.LayoutViewStyle.SingleRecordView;
            this.MsjvGridControl.Location = new System.Drawing.Point(594, 3);
            this.MsjvGridControl.Name = "MsjvGridControl";
            this.MsjvGridControl.OptionsView.AutoScaleBands = true;
            this.MsjvGridControl.OptionsView.LevelIndent = 3;
            this.MsjvGridControl.Size = new System.Drawing.Size(193, 107);
            this.MsjvGridControl.TabIndex = 7;
            // 
            // ProcesovGridControl
            // 
            this.ProcesovGridControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ProcesovGridControl.LayoutStyle = DevExpress.XtraVerticalGrid.LayoutViewStyle.SingleRecordView;
            this.ProcesovGridControl.Location = new System.Drawing.Point(3, 3);
            this.ProcesovGridControl.Name = "ProcesovGridControl";
            this.ProcesovGridControl.OptionsView.AutoScaleBands = true;
            this.ProcesovGridControl.OptionsView.LevelIndent = 3;
            this.ProcesovGridControl.Size = new System.Drawing.Size(191, 107);
            this.ProcesovGridControl.TabIndex = 5;
            // 
            // ResultadosvGridControl
            // 
            this.ResultadosvGridControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ResultadosvGridControl.LayoutStyle = DevExpress.XtraVerticalGrid.LayoutViewStyle.SingleRecordView;
            this.ResultadosvGridControl.Location = new System.Drawing.Point(200, 3);
            this.ResultadosvGridControl.Name = "ResultadosvGridControl";
            this.ResultadosvGridControl.OptionsView.AutoScaleBands = true;
            this.ResultadosvGridControl.OptionsView.LevelIndent = 3;
            this.ResultadosvGridControl.Size = new System.Drawing.Size(191, 107);
            this.ResultadosvGridControl.TabIndex = 6;
            // 
            // xANC370010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(790, 599);
            this.Name = "xANC370010";
            this.Text = "Resultado de Descarga";
            this.Load += new System.EventHandler(this.xANC370010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            this.panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ResultgridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ResultgridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemTextEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).EndInit();
            this.pnlReporteResultados.ResumeLayout(false);
            this.tableLayoutPanel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.EstadoVGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MsjvGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProcesovGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ResultadosvGridControl)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
        private System.Windows.Forms.Panel panel1;
        private DevExpress.XtraGrid.GridControl ResultgridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView ResultgridView;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCEmisorgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RazonSocialEmisorgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCReceptorgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RazonSocialReceptorgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechadeEmisiongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechadeTimbradogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotalgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn OrigengridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoComprobantegridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemTextEdit repositoryItemTextEdit1;
        private DevExpress.XtraGrid.Columns.GridColumn EstadogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn DescargadogridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit1;
        private DevExpress.XtraGrid.Columns.GridColumn ImportadogridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit2;
        private DevExpress.XtraGrid.Columns.GridColumn ResultadogridColumn;
        private System.Windows.Forms.Panel pnlReporteResultados;
        private DevExpress.XtraVerticalGrid.VGridControl EstadoVGridControl;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit3;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private DevExpress.XtraVerticalGrid.VGridControl ProcesovGridControl;
        private DevExpress.XtraVerticalGrid.VGridControl MsjvGridControl;
        private DevExpress.XtraVerticalGrid.VGridControl ResultadosvGridControl;
    }
}
