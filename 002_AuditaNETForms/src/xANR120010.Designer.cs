namespace AuditaNET.Forms
{
    partial class xANR120010
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private DevExpress.XtraGrid.GridControl ResultgridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView ResultgridView;
        private DevExpress.Utils.ImageCollection Largeimage;
        private DevExpress.XtraBars.BarButtonItem BuscarbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ExportarbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem VistaPreviabarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCEmisorgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RazonSocialEmisorgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCReceptorgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RazonSocialReceptorgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechadeEmisiongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechadeTimbradogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotalgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoComprobantegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn EstadogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn DescargadogridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit1;
        private DevExpress.XtraGrid.Columns.GridColumn ImportadogridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit2;
        private DevExpress.XtraGrid.Columns.GridColumn ResultadogridColumn;

        protected override void Dispose( bool disposing )
        {
            if( disposing && (components != null) )
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager( typeof( xANR120010 ) );
            DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem1 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip2 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem3 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem2 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem2 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem4 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip3 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem5 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem3 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem3 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem6 = new DevExpress.Utils.ToolTipTitleItem();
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
            this.TipoComprobantegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.EstadogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.DescargadogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.ImportadogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit2 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.ResultadogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Largeimage = new DevExpress.Utils.ImageCollection( this.components );
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.BuscarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ExportarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.VistaPreviabarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            ( (System.ComponentModel.ISupportInitialize)(this.RibbonControl) ).BeginInit();
            ( (System.ComponentModel.ISupportInitialize)(this.ClientPanel) ).BeginInit();
            this.ClientPanel.SuspendLayout();
            ( (System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection) ).BeginInit();
            ( (System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1) ).BeginInit();
            ( (System.ComponentModel.ISupportInitialize)(this.ResultgridControl) ).BeginInit();
            ( (System.ComponentModel.ISupportInitialize)(this.ResultgridView) ).BeginInit();
            ( (System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1) ).BeginInit();
            ( (System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2) ).BeginInit();
            ( (System.ComponentModel.ISupportInitialize)(this.Largeimage) ).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl.ExpandCollapseItem
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange( new DevExpress.XtraBars.BarItem[] {
            this.BuscarbarButtonItem,
            this.ExportarbarButtonItem,
            this.VistaPreviabarButtonItem} );
            this.RibbonControl.LargeImages = this.Largeimage;
            this.RibbonControl.MaxItemId = 12;
            this.RibbonControl.Pages.AddRange( new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1} );
            this.RibbonControl.Size = new System.Drawing.Size( 780, 131 );
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add( this.ResultgridControl );
            this.ClientPanel.Location = new System.Drawing.Point( 0, 131 );
            this.ClientPanel.Size = new System.Drawing.Size( 780, 417 );
            // 
            // GeneralSmallImageCollection
            // 
            this.GeneralSmallImageCollection.ImageStream = ( (DevExpress.Utils.ImageCollectionStreamer)( resources.GetObject( "GeneralSmallImageCollection.ImageStream" ) ) );
            this.GeneralSmallImageCollection.Images.SetKeyName( 0, "exit_24_hot.png" );
            this.GeneralSmallImageCollection.Images.SetKeyName( 1, "user_32.png" );
            this.GeneralSmallImageCollection.Images.SetKeyName( 2, "win_32_hot.png" );
            this.GeneralSmallImageCollection.Images.SetKeyName( 3, "Help.png" );
            this.GeneralSmallImageCollection.Images.SetKeyName( 4, "1412975925_Revert.png" );
            // 
            // ResultgridControl
            // 
            this.ResultgridControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ResultgridControl.Location = new System.Drawing.Point( 0, 0 );
            this.ResultgridControl.MainView = this.ResultgridView;
            this.ResultgridControl.MenuManager = this.RibbonControl;
            this.ResultgridControl.Name = "ResultgridControl";
            this.ResultgridControl.RepositoryItems.AddRange( new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemCheckEdit1,
            this.repositoryItemCheckEdit2} );
            this.ResultgridControl.Size = new System.Drawing.Size( 780, 417 );
            this.ResultgridControl.TabIndex = 0;
            this.ResultgridControl.ViewCollection.AddRange( new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.ResultgridView} );
            // 
            // ResultgridView
            // 
            this.ResultgridView.Columns.AddRange( new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.UUIDgridColumn,
            this.RFCEmisorgridColumn,
            this.RazonSocialEmisorgridColumn,
            this.RFCReceptorgridColumn,
            this.RazonSocialReceptorgridColumn,
            this.FechadeEmisiongridColumn,
            this.FechadeTimbradogridColumn,
            this.TotalgridColumn,
            this.TipoComprobantegridColumn,
            this.EstadogridColumn,
            this.DescargadogridColumn,
            this.ImportadogridColumn,
            this.ResultadogridColumn} );
            this.ResultgridView.GridControl = this.ResultgridControl;
            this.ResultgridView.GroupPanelText = "Arrastra una columna aqui para agrupar en base a esa columna.";
            this.ResultgridView.Name = "ResultgridView";
            this.ResultgridView.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.False;
            this.ResultgridView.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.False;
            this.ResultgridView.OptionsBehavior.Editable = false;
            this.ResultgridView.OptionsBehavior.ReadOnly = true;
            this.ResultgridView.OptionsView.AutoCalcPreviewLineCount = true;
            this.ResultgridView.OptionsView.ColumnAutoWidth = false;
            this.ResultgridView.OptionsView.ShowFooter = true;
            this.ResultgridView.OptionsView.ShowPreview = true;
            this.ResultgridView.PreviewFieldName = "Resultado";
            this.ResultgridView.RowStyle += new DevExpress.XtraGrid.Views.Grid.RowStyleEventHandler( this.xvResult_RowStyle );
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
            this.RFCEmisorgridColumn.FieldName = "RFC Emisor";
            this.RFCEmisorgridColumn.Name = "RFCEmisorgridColumn";
            this.RFCEmisorgridColumn.Visible = true;
            this.RFCEmisorgridColumn.VisibleIndex = 1;
            // 
            // RazonSocialEmisorgridColumn
            // 
            this.RazonSocialEmisorgridColumn.Caption = "Razón Social Emisor";
            this.RazonSocialEmisorgridColumn.FieldName = "Razón Social Emisor";
            this.RazonSocialEmisorgridColumn.Name = "RazonSocialEmisorgridColumn";
            this.RazonSocialEmisorgridColumn.Summary.AddRange( new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem( DevExpress.Data.SummaryItemType.Count, "Razón Social Emisor", "Registros {0}")} );
            this.RazonSocialEmisorgridColumn.Visible = true;
            this.RazonSocialEmisorgridColumn.VisibleIndex = 2;
            this.RazonSocialEmisorgridColumn.Width = 255;
            // 
            // RFCReceptorgridColumn
            // 
            this.RFCReceptorgridColumn.Caption = "RFC Receptor";
            this.RFCReceptorgridColumn.FieldName = "RFC Receptor";
            this.RFCReceptorgridColumn.Name = "RFCReceptorgridColumn";
            this.RFCReceptorgridColumn.Visible = true;
            this.RFCReceptorgridColumn.VisibleIndex = 3;
            // 
            // RazonSocialReceptorgridColumn
            // 
            this.RazonSocialReceptorgridColumn.Caption = "Razón Social Receptor";
            this.RazonSocialReceptorgridColumn.FieldName = "Razón Social Receptor";
            this.RazonSocialReceptorgridColumn.Name = "RazonSocialReceptorgridColumn";
            this.RazonSocialReceptorgridColumn.Visible = true;
            this.RazonSocialReceptorgridColumn.VisibleIndex = 4;
            this.RazonSocialReceptorgridColumn.Width = 255;
            // 
            // FechadeEmisiongridColumn
            // 
            this.FechadeEmisiongridColumn.Caption = "Fecha de Emisión";
            this.FechadeEmisiongridColumn.FieldName = "Fecha de Emisión";
            this.FechadeEmisiongridColumn.Name = "FechadeEmisiongridColumn";
            this.FechadeEmisiongridColumn.Visible = true;
            this.FechadeEmisiongridColumn.VisibleIndex = 5;
            // 
            // FechadeTimbradogridColumn
            // 
            this.FechadeTimbradogridColumn.Caption = "Fecha de Timbrado";
            this.FechadeTimbradogridColumn.FieldName = "Fecha de Timbrado";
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
            this.TotalgridColumn.Summary.AddRange( new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem( DevExpress.Data.SummaryItemType.Sum, "Total", "{0:c2}")} );
            this.TotalgridColumn.Visible = true;
            this.TotalgridColumn.VisibleIndex = 7;
            // 
            // TipoComprobantegridColumn
            // 
            this.TipoComprobantegridColumn.Caption = "Tipo Comprobante";
            this.TipoComprobantegridColumn.FieldName = "Tipo Comprobante";
            this.TipoComprobantegridColumn.Name = "TipoComprobantegridColumn";
            this.TipoComprobantegridColumn.Visible = true;
            this.TipoComprobantegridColumn.VisibleIndex = 8;
            // 
            // EstadogridColumn
            // 
            this.EstadogridColumn.Caption = "Estado";
            this.EstadogridColumn.FieldName = "Estado";
            this.EstadogridColumn.Name = "EstadogridColumn";
            this.EstadogridColumn.Visible = true;
            this.EstadogridColumn.VisibleIndex = 9;
            // 
            // DescargadogridColumn
            // 
            this.DescargadogridColumn.Caption = "Descargado";
            this.DescargadogridColumn.ColumnEdit = this.repositoryItemCheckEdit1;
            this.DescargadogridColumn.FieldName = "Descargado";
            this.DescargadogridColumn.Name = "DescargadogridColumn";
            this.DescargadogridColumn.Summary.AddRange( new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem( DevExpress.Data.SummaryItemType.Sum, "Descargado", "{0:N0}")} );
            this.DescargadogridColumn.Visible = true;
            this.DescargadogridColumn.VisibleIndex = 10;
            // 
            // repositoryItemCheckEdit1
            // 
            this.repositoryItemCheckEdit1.AutoHeight = false;
            this.repositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined;
            this.repositoryItemCheckEdit1.Name = "repositoryItemCheckEdit1";
            this.repositoryItemCheckEdit1.PictureChecked = global::AuditaNET.Properties.Resources.Symbol_Check;
            this.repositoryItemCheckEdit1.PictureUnchecked = global::AuditaNET.Properties.Resources.Symbol_Delete_12x12;
            // 
            // ImportadogridColumn
            // 
            this.ImportadogridColumn.Caption = "Importado";
            this.ImportadogridColumn.ColumnEdit = this.repositoryItemCheckEdit2;
            this.ImportadogridColumn.FieldName = "Importado";
            this.ImportadogridColumn.Name = "ImportadogridColumn";
            this.ImportadogridColumn.Summary.AddRange( new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem( DevExpress.Data.SummaryItemType.Sum, "Importado", "{0:N0}")} );
            this.ImportadogridColumn.Visible = true;
            this.ImportadogridColumn.VisibleIndex = 11;
            // 
            // repositoryItemCheckEdit2
            // 
            this.repositoryItemCheckEdit2.AutoHeight = false;
            this.repositoryItemCheckEdit2.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined;
            this.repositoryItemCheckEdit2.Name = "repositoryItemCheckEdit2";
            this.repositoryItemCheckEdit2.PictureChecked = global::AuditaNET.Properties.Resources.Symbol_Check;
            this.repositoryItemCheckEdit2.PictureUnchecked = global::AuditaNET.Properties.Resources.Symbol_Delete_12x12;
            // 
            // ResultadogridColumn
            // 
            this.ResultadogridColumn.Caption = "Resultado";
            this.ResultadogridColumn.FieldName = "Resultado";
            this.ResultadogridColumn.Name = "ResultadogridColumn";
            this.ResultadogridColumn.Visible = true;
            this.ResultadogridColumn.VisibleIndex = 12;
            this.ResultadogridColumn.Width = 255;
            // 
            // Largeimage
            // 
            this.Largeimage.ImageSize = new System.Drawing.Size( 32, 32 );
            this.Largeimage.ImageStream = ( (DevExpress.Utils.ImageCollectionStreamer)( resources.GetObject( "Largeimage.ImageStream" ) ) );
            this.Largeimage.Images.SetKeyName( 0, "xml.png" );
            this.Largeimage.Images.SetKeyName( 1, "document_print_preview.png" );
            this.Largeimage.Images.SetKeyName( 2, "excel.png" );
            this.Largeimage.Images.SetKeyName( 3, "search.png" );
            this.Largeimage.Images.SetKeyName( 4, "messages-icon.png" );
            this.Largeimage.Images.SetKeyName( 5, "cancel.png" );
            this.Largeimage.Images.SetKeyName( 6, "document_cancel.png" );
            this.Largeimage.Images.SetKeyName( 7, "Apps-file-manager-icon.png" );
            this.Largeimage.Images.SetKeyName( 8, "calendar_month.png" );
            this.Largeimage.Images.SetKeyName( 9, "report-icon.png" );
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange( new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1} );
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Principal";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add( this.BuscarbarButtonItem );
            this.ribbonPageGroup1.ItemLinks.Add( this.ExportarbarButtonItem );
            this.ribbonPageGroup1.ItemLinks.Add( this.VistaPreviabarButtonItem );
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Principal";
            // 
            // BuscarbarButtonItem
            // 
            this.BuscarbarButtonItem.Caption = "Buscar";
            this.BuscarbarButtonItem.Id = 9;
            this.BuscarbarButtonItem.LargeImageIndex = 3;
            this.BuscarbarButtonItem.Name = "BuscarbarButtonItem";
            toolTipTitleItem1.Text = "Buscar";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Con esta opción habilita el panel de busqueda";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "RalleNia";
            superToolTip1.Items.Add( toolTipTitleItem1 );
            superToolTip1.Items.Add( toolTipItem1 );
            superToolTip1.Items.Add( toolTipSeparatorItem1 );
            superToolTip1.Items.Add( toolTipTitleItem2 );
            this.BuscarbarButtonItem.SuperTip = superToolTip1;
            this.BuscarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler( this.bbiFind_ItemClick );
            // 
            // ExportarbarButtonItem
            // 
            this.ExportarbarButtonItem.Caption = "Exportar a Excel";
            this.ExportarbarButtonItem.Id = 10;
            this.ExportarbarButtonItem.LargeImageIndex = 2;
            this.ExportarbarButtonItem.Name = "ExportarbarButtonItem";
            toolTipTitleItem3.Text = "Exportar a Excel";
            toolTipItem2.LeftIndent = 6;
            toolTipItem2.Text = "Esporta el resultado de esta pantalla a un archivo de excel.";
            toolTipTitleItem4.LeftIndent = 6;
            toolTipTitleItem4.Text = "RalleNia";
            superToolTip2.Items.Add( toolTipTitleItem3 );
            superToolTip2.Items.Add( toolTipItem2 );
            superToolTip2.Items.Add( toolTipSeparatorItem2 );
            superToolTip2.Items.Add( toolTipTitleItem4 );
            this.ExportarbarButtonItem.SuperTip = superToolTip2;
            this.ExportarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler( this.bbiExcel_ItemClick );
            // 
            // VistaPreviabarButtonItem
            // 
            this.VistaPreviabarButtonItem.Caption = "Vista Preliminar";
            this.VistaPreviabarButtonItem.Id = 11;
            this.VistaPreviabarButtonItem.LargeImageIndex = 1;
            this.VistaPreviabarButtonItem.Name = "VistaPreviabarButtonItem";
            toolTipTitleItem5.Text = "Vista Preliminar";
            toolTipItem3.LeftIndent = 6;
            toolTipItem3.Text = "Muestra una pantalla con la vista previa a la impresión";
            toolTipTitleItem6.LeftIndent = 6;
            toolTipTitleItem6.Text = "RalleNia";
            superToolTip3.Items.Add( toolTipTitleItem5 );
            superToolTip3.Items.Add( toolTipItem3 );
            superToolTip3.Items.Add( toolTipSeparatorItem3 );
            superToolTip3.Items.Add( toolTipTitleItem6 );
            this.VistaPreviabarButtonItem.SuperTip = superToolTip3;
            this.VistaPreviabarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler( this.bbiPreview_ItemClick );
            // 
            // xANR120010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF( 6F, 13F );
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size( 780, 579 );
            this.Name = "xANR120010";
            this.Text = "Comprobantes no importados.";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.Load += new System.EventHandler( this.xANR120010_Load );
            ( (System.ComponentModel.ISupportInitialize)(this.RibbonControl) ).EndInit();
            ( (System.ComponentModel.ISupportInitialize)(this.ClientPanel) ).EndInit();
            this.ClientPanel.ResumeLayout( false );
            ( (System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection) ).EndInit();
            ( (System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1) ).EndInit();
            ( (System.ComponentModel.ISupportInitialize)(this.ResultgridControl) ).EndInit();
            ( (System.ComponentModel.ISupportInitialize)(this.ResultgridView) ).EndInit();
            ( (System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1) ).EndInit();
            ( (System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2) ).EndInit();
            ( (System.ComponentModel.ISupportInitialize)(this.Largeimage) ).EndInit();
            this.ResumeLayout( false );

        }
    }
}
