namespace SATProcessWinForm.Forms.SATWSProcess
{
    partial class xANC730010
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private DevExpress.XtraBars.BarButtonItem barButtonAcciones;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup OptionsRibbonPageGroup;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraEditors.TextEdit textEditEstatus;
        private DevExpress.XtraEditors.TextEdit textEditFactura;
        private DevExpress.XtraEditors.DateEdit textEditFechaInicial;
        private DevExpress.XtraEditors.DateEdit textEditFechaFinal;
        private DevExpress.XtraLayout.LayoutControlGroup Root;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
        private DevExpress.XtraEditors.TextEdit textEditCodigo;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem6;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        private DevExpress.XtraEditors.TextEdit textEdit1;
        private DevExpress.XtraEditors.MemoEdit memoEditResultado;
        private DevExpress.XtraEditors.TextEdit textEditIdSolicitud;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem5;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem7;
        private DevExpress.XtraEditors.TextEdit textEditTipoSolicitud;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem8;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraBars.BarButtonItem ReintentButtonItem;
        private DevExpress.XtraGrid.GridControl ControlGridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView ControlGridView;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem9;
        private DevExpress.XtraGrid.Columns.GridColumn DateControlGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ResultGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn IntentsGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn StatusGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn MessageGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ActionGridColumn;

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
        #region component designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC730010));
            DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem1 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip2 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipItem toolTipItem2 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipItem toolTipItem3 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem2 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem3 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip3 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem4 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem4 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem3 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem5 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip4 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem6 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem5 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem4 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem7 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip5 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem8 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem6 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem5 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem9 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip6 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem10 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem7 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem6 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem11 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip7 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem12 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem8 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem7 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem13 = new DevExpress.Utils.ToolTipTitleItem();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ReintentButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.OptionsRibbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.barButtonAcciones = new DevExpress.XtraBars.BarButtonItem();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.ControlGridControl = new DevExpress.XtraGrid.GridControl();
            this.ControlGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.DateControlGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ResultGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.StatusGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IntentsGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MessageGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ActionGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.memoEditResultado = new DevExpress.XtraEditors.MemoEdit();
            this.textEditCodigo = new DevExpress.XtraEditors.TextEdit();
            this.textEditEstatus = new DevExpress.XtraEditors.TextEdit();
            this.textEditFactura = new DevExpress.XtraEditors.TextEdit();
            this.textEditFechaInicial = new DevExpress.XtraEditors.DateEdit();
            this.textEditFechaFinal = new DevExpress.XtraEditors.DateEdit();
            this.textEditIdSolicitud = new DevExpress.XtraEditors.TextEdit();
            this.textEditTipoSolicitud = new DevExpress.XtraEditors.TextEdit();
            this.Root = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem5 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem7 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem6 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem8 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem1 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlItem9 = new DevExpress.XtraLayout.LayoutControlItem();
            this.textEdit1 = new DevExpress.XtraEditors.TextEdit();
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ControlGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ControlGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.memoEditResultado.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditCodigo.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditEstatus.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditFactura.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditFechaInicial.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditFechaInicial.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditFechaFinal.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditFechaFinal.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditIdSolicitud.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditTipoSolicitud.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Root)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem7)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem8)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem9)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEdit1.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.barButtonAcciones,
            this.ReintentButtonItem});
            this.RibbonControl.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.RibbonControl.MaxItemId = 11;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(703, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.ClientPanel.Size = new System.Drawing.Size(703, 492);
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
            this.ribbonPageGroup1,
            this.OptionsRibbonPageGroup});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Proceso";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.ReintentButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Reintentar";
            // 
            // ReintentButtonItem
            // 
            this.ReintentButtonItem.Caption = "Reintentar";
            this.ReintentButtonItem.Enabled = false;
            this.ReintentButtonItem.Id = 10;
            this.ReintentButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("ReintentButtonItem.ImageOptions.Image")));
            this.ReintentButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("ReintentButtonItem.ImageOptions.LargeImage")));
            this.ReintentButtonItem.Name = "ReintentButtonItem";
            this.ReintentButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ReintentButtonItem_ItemClick);
            // 
            // OptionsRibbonPageGroup
            // 
            this.OptionsRibbonPageGroup.ItemLinks.Add(this.barButtonAcciones);
            this.OptionsRibbonPageGroup.Name = "OptionsRibbonPageGroup";
            this.OptionsRibbonPageGroup.Text = "Accion por solicitud";
            this.OptionsRibbonPageGroup.Visible = false;
            // 
            // barButtonAcciones
            // 
            this.barButtonAcciones.Id = 9;
            this.barButtonAcciones.ImageOptions.Image = global::SATProcessWinForm.Properties.Resources.reset2_16x16;
            this.barButtonAcciones.ImageOptions.LargeImage = global::SATProcessWinForm.Properties.Resources.reset2_32x32;
            this.barButtonAcciones.Name = "barButtonAcciones";
            toolTipTitleItem1.Text = "Accion por Estatus";
            toolTipItem1.Text = "Permite realizar acciones de acuerdo al estatus";
            toolTipTitleItem2.Text = "EJEMPLO SOLUCIONES";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipSeparatorItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.barButtonAcciones.SuperTip = superToolTip1;
            this.barButtonAcciones.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonAcciones_ItemClick);
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.ControlGridControl);
            this.layoutControl1.Controls.Add(this.memoEditResultado);
            this.layoutControl1.Controls.Add(this.textEditCodigo);
            this.layoutControl1.Controls.Add(this.textEditEstatus);
            this.layoutControl1.Controls.Add(this.textEditFactura);
            this.layoutControl1.Controls.Add(this.textEditFechaInicial);
            this.layoutControl1.Controls.Add(this.textEditFechaFinal);
            this.layoutControl1.Controls.Add(this.textEditIdSolicitud);
            this.layoutControl1.Controls.Add(this.textEditTipoSolicitud);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(861, 0, 812, 500);
            this.layoutControl1.Root = this.Root;
            this.layoutControl1.Size = new System.Drawing.Size(703, 492);
            this.layoutControl1.TabIndex = 1;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // ControlGridControl
            // 
            this.ControlGridControl.Location = new System.Drawing.Point(12, 180);
            this.ControlGridControl.MainView = this.ControlGridView;
            this.ControlGridControl.MenuManager = this.RibbonControl;
            this.ControlGridControl.Name = "ControlGridControl";
            this.ControlGridControl.Size = new System.Drawing.Size(679, 300);
            this.ControlGridControl.TabIndex = 14;
            this.ControlGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.ControlGridView});
            // 
            // ControlGridView
            // 
            this.ControlGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.DateControlGridColumn,
            this.ResultGridColumn,
            this.StatusGridColumn,
            this.IntentsGridColumn,
            this.MessageGridColumn,
            this.ActionGridColumn});
            this.ControlGridView.CustomizationFormBounds = new System.Drawing.Rectangle(470, -557, 260, 232);
            this.ControlGridView.GridControl = this.ControlGridControl;
            this.ControlGridView.Name = "ControlGridView";
            this.ControlGridView.OptionsBehavior.Editable = false;
            this.ControlGridView.OptionsView.ShowViewCaption = true;
            this.ControlGridView.ViewCaption = "Seguimiento de solicitud";
            // 
            // DateControlGridColumn
            // 
            this.DateControlGridColumn.Caption = "Fecha";
            this.DateControlGridColumn.DisplayFormat.FormatString = "d/M/yyyy HH:mm:ss";
            this.DateControlGridColumn.FieldName = "Fecha";
            this.DateControlGridColumn.Name = "DateControlGridColumn";
            this.DateControlGridColumn.UnboundType = DevExpress.Data.UnboundColumnType.DateTime;
            this.DateControlGridColumn.Visible = true;
            this.DateControlGridColumn.VisibleIndex = 0;
            this.DateControlGridColumn.Width = 130;
            // 
            // ResultGridColumn
            // 
            this.ResultGridColumn.Caption = "Resultado";
            this.ResultGridColumn.FieldName = "Resultado";
            this.ResultGridColumn.Name = "ResultGridColumn";
            this.ResultGridColumn.Visible = true;
            this.ResultGridColumn.VisibleIndex = 1;
            this.ResultGridColumn.Width = 60;
            // 
            // StatusGridColumn
            // 
            this.StatusGridColumn.Caption = "Estatus";
            this.StatusGridColumn.FieldName = "Estatus";
            this.StatusGridColumn.Name = "StatusGridColumn";
            this.StatusGridColumn.Visible = true;
            this.StatusGridColumn.VisibleIndex = 2;
            this.StatusGridColumn.Width = 99;
            // 
            // IntentsGridColumn
            // 
            this.IntentsGridColumn.Caption = "Intentos";
            this.IntentsGridColumn.FieldName = "Intentos";
            this.IntentsGridColumn.Name = "IntentsGridColumn";
            this.IntentsGridColumn.Visible = true;
            this.IntentsGridColumn.VisibleIndex = 3;
            this.IntentsGridColumn.Width = 60;
            // 
            // MessageGridColumn
            // 
            this.MessageGridColumn.Caption = "Mensaje";
            this.MessageGridColumn.FieldName = "Mensaje";
            this.MessageGridColumn.Name = "MessageGridColumn";
            this.MessageGridColumn.Visible = true;
            this.MessageGridColumn.VisibleIndex = 4;
            this.MessageGridColumn.Width = 228;
            // 
            // ActionGridColumn
            // 
            this.ActionGridColumn.Caption = "Acción";
            this.ActionGridColumn.FieldName = "Accion";
            this.ActionGridColumn.Name = "ActionGridColumn";
            this.ActionGridColumn.Width = 99;
            // 
            // memoEditResultado
            // 
            this.memoEditResultado.Location = new System.Drawing.Point(127, 108);
            this.memoEditResultado.MenuManager = this.RibbonControl;
            this.memoEditResultado.Name = "memoEditResultado";
            this.memoEditResultado.Properties.ReadOnly = true;
            this.memoEditResultado.Size = new System.Drawing.Size(564, 68);
            this.memoEditResultado.StyleController = this.layoutControl1;
            toolTipItem2.Text = "Resultado";
            toolTipItem3.Text = "Permite visualizar un mensaje de la accion realizada por estatus";
            toolTipTitleItem3.Text = "EJEMPLO SOLUCIONES";
            superToolTip2.Items.Add(toolTipItem2);
            superToolTip2.Items.Add(toolTipItem3);
            superToolTip2.Items.Add(toolTipSeparatorItem2);
            superToolTip2.Items.Add(toolTipTitleItem3);
            this.memoEditResultado.SuperTip = superToolTip2;
            this.memoEditResultado.TabIndex = 12;
            // 
            // textEditCodigo
            // 
            this.textEditCodigo.Location = new System.Drawing.Point(468, 60);
            this.textEditCodigo.MenuManager = this.RibbonControl;
            this.textEditCodigo.Name = "textEditCodigo";
            this.textEditCodigo.Properties.ReadOnly = true;
            this.textEditCodigo.Size = new System.Drawing.Size(223, 20);
            this.textEditCodigo.StyleController = this.layoutControl1;
            toolTipTitleItem4.Text = "Codigo Resultado";
            toolTipItem4.Text = "Permite visualizar el codigo de resultado de acuerdo a las acciones realizadas";
            toolTipTitleItem5.Text = "EJEMPLO SOLUCIONES";
            superToolTip3.Items.Add(toolTipTitleItem4);
            superToolTip3.Items.Add(toolTipItem4);
            superToolTip3.Items.Add(toolTipSeparatorItem3);
            superToolTip3.Items.Add(toolTipTitleItem5);
            this.textEditCodigo.SuperTip = superToolTip3;
            this.textEditCodigo.TabIndex = 9;
            // 
            // textEditEstatus
            // 
            this.textEditEstatus.Location = new System.Drawing.Point(127, 60);
            this.textEditEstatus.Name = "textEditEstatus";
            this.textEditEstatus.Properties.ReadOnly = true;
            this.textEditEstatus.Size = new System.Drawing.Size(222, 20);
            this.textEditEstatus.StyleController = this.layoutControl1;
            toolTipTitleItem6.Text = "Estatus:";
            toolTipItem5.Text = "Estatus de la factura enviada al SAT";
            toolTipTitleItem7.Text = "EJEMPLO SOLUCIONES";
            superToolTip4.Items.Add(toolTipTitleItem6);
            superToolTip4.Items.Add(toolTipItem5);
            superToolTip4.Items.Add(toolTipSeparatorItem4);
            superToolTip4.Items.Add(toolTipTitleItem7);
            this.textEditEstatus.SuperTip = superToolTip4;
            this.textEditEstatus.TabIndex = 7;
            // 
            // textEditFactura
            // 
            this.textEditFactura.Location = new System.Drawing.Point(468, 12);
            this.textEditFactura.Name = "textEditFactura";
            this.textEditFactura.Properties.ReadOnly = true;
            this.textEditFactura.Size = new System.Drawing.Size(223, 20);
            this.textEditFactura.StyleController = this.layoutControl1;
            toolTipTitleItem8.Text = "Tipo de Factura:";
            toolTipItem6.Text = "Define si es una factura emitida o recibida";
            toolTipTitleItem9.Text = "EJEMPLO SOLUCIONES";
            superToolTip5.Items.Add(toolTipTitleItem8);
            superToolTip5.Items.Add(toolTipItem6);
            superToolTip5.Items.Add(toolTipSeparatorItem5);
            superToolTip5.Items.Add(toolTipTitleItem9);
            this.textEditFactura.SuperTip = superToolTip5;
            this.textEditFactura.TabIndex = 4;
            // 
            // textEditFechaInicial
            // 
            this.textEditFechaInicial.EditValue = null;
            this.textEditFechaInicial.Location = new System.Drawing.Point(127, 36);
            this.textEditFechaInicial.Name = "textEditFechaInicial";
            this.textEditFechaInicial.Properties.AllowDropDownWhenReadOnly = DevExpress.Utils.DefaultBoolean.False;
            this.textEditFechaInicial.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.textEditFechaInicial.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.textEditFechaInicial.Properties.DisplayFormat.FormatString = "";
            this.textEditFechaInicial.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.textEditFechaInicial.Properties.EditFormat.FormatString = "";
            this.textEditFechaInicial.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.textEditFechaInicial.Properties.Mask.EditMask = "";
            this.textEditFechaInicial.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.None;
            this.textEditFechaInicial.Properties.ReadOnly = true;
            this.textEditFechaInicial.Size = new System.Drawing.Size(222, 20);
            this.textEditFechaInicial.StyleController = this.layoutControl1;
            toolTipTitleItem10.Text = "Fecha Inicial:";
            toolTipItem7.Text = "Fecha inicial de la factura emitida o recibida";
            toolTipTitleItem11.Text = "EJEMPLO SOLUCIONES";
            superToolTip6.Items.Add(toolTipTitleItem10);
            superToolTip6.Items.Add(toolTipItem7);
            superToolTip6.Items.Add(toolTipSeparatorItem6);
            superToolTip6.Items.Add(toolTipTitleItem11);
            this.textEditFechaInicial.SuperTip = superToolTip6;
            this.textEditFechaInicial.TabIndex = 5;
            // 
            // textEditFechaFinal
            // 
            this.textEditFechaFinal.EditValue = null;
            this.textEditFechaFinal.Location = new System.Drawing.Point(468, 36);
            this.textEditFechaFinal.Name = "textEditFechaFinal";
            this.textEditFechaFinal.Properties.AllowDropDownWhenReadOnly = DevExpress.Utils.DefaultBoolean.False;
            this.textEditFechaFinal.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.textEditFechaFinal.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.textEditFechaFinal.Properties.DisplayFormat.FormatString = "";
            this.textEditFechaFinal.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.textEditFechaFinal.Properties.EditFormat.FormatString = "";
            this.textEditFechaFinal.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.textEditFechaFinal.Properties.Mask.EditMask = "";
            this.textEditFechaFinal.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.None;
            this.textEditFechaFinal.Properties.ReadOnly = true;
            this.textEditFechaFinal.Size = new System.Drawing.Size(223, 20);
            this.textEditFechaFinal.StyleController = this.layoutControl1;
            toolTipTitleItem12.Text = "Fecha Final:";
            toolTipItem8.Text = "Fecha final de la factura emitida o recibida";
            toolTipTitleItem13.Text = "EJEMPLO SOLUCIONES";
            superToolTip7.Items.Add(toolTipTitleItem12);
            superToolTip7.Items.Add(toolTipItem8);
            superToolTip7.Items.Add(toolTipSeparatorItem7);
            superToolTip7.Items.Add(toolTipTitleItem13);
            this.textEditFechaFinal.SuperTip = superToolTip7;
            this.textEditFechaFinal.TabIndex = 6;
            // 
            // textEditIdSolicitud
            // 
            this.textEditIdSolicitud.Location = new System.Drawing.Point(127, 12);
            this.textEditIdSolicitud.MenuManager = this.RibbonControl;
            this.textEditIdSolicitud.Name = "textEditIdSolicitud";
            this.textEditIdSolicitud.Properties.ReadOnly = true;
            this.textEditIdSolicitud.Size = new System.Drawing.Size(222, 20);
            this.textEditIdSolicitud.StyleController = this.layoutControl1;
            this.textEditIdSolicitud.TabIndex = 10;
            // 
            // textEditTipoSolicitud
            // 
            this.textEditTipoSolicitud.Location = new System.Drawing.Point(127, 84);
            this.textEditTipoSolicitud.MenuManager = this.RibbonControl;
            this.textEditTipoSolicitud.Name = "textEditTipoSolicitud";
            this.textEditTipoSolicitud.Properties.ReadOnly = true;
            this.textEditTipoSolicitud.Size = new System.Drawing.Size(222, 20);
            this.textEditTipoSolicitud.StyleController = this.layoutControl1;
            this.textEditTipoSolicitud.TabIndex = 13;
            // 
            // Root
            // 
            this.Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.Root.GroupBordersVisible = false;
            this.Root.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem2,
            this.layoutControlItem4,
            this.layoutControlItem5,
            this.layoutControlItem7,
            this.layoutControlItem3,
            this.layoutControlItem6,
            this.layoutControlItem1,
            this.layoutControlItem8,
            this.emptySpaceItem1,
            this.layoutControlItem9});
            this.Root.Name = "Root";
            this.Root.Size = new System.Drawing.Size(703, 492);
            this.Root.TextVisible = false;
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.textEditFechaInicial;
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 24);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(341, 24);
            this.layoutControlItem2.Text = "Fecha Inicial:";
            this.layoutControlItem2.TextSize = new System.Drawing.Size(112, 13);
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.Control = this.textEditEstatus;
            this.layoutControlItem4.Location = new System.Drawing.Point(0, 48);
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Size = new System.Drawing.Size(341, 24);
            this.layoutControlItem4.Text = "Estatus:";
            this.layoutControlItem4.TextSize = new System.Drawing.Size(112, 13);
            // 
            // layoutControlItem5
            // 
            this.layoutControlItem5.Control = this.textEditIdSolicitud;
            this.layoutControlItem5.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem5.Name = "layoutControlItem5";
            this.layoutControlItem5.Size = new System.Drawing.Size(341, 24);
            this.layoutControlItem5.Text = "Id:";
            this.layoutControlItem5.TextSize = new System.Drawing.Size(112, 13);
            // 
            // layoutControlItem7
            // 
            this.layoutControlItem7.Control = this.memoEditResultado;
            this.layoutControlItem7.Location = new System.Drawing.Point(0, 96);
            this.layoutControlItem7.Name = "layoutControlItem7";
            this.layoutControlItem7.Size = new System.Drawing.Size(683, 72);
            this.layoutControlItem7.Text = "Resultado";
            this.layoutControlItem7.TextSize = new System.Drawing.Size(112, 13);
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.textEditFechaFinal;
            this.layoutControlItem3.Location = new System.Drawing.Point(341, 24);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(342, 24);
            this.layoutControlItem3.Text = "Fecha Final:";
            this.layoutControlItem3.TextSize = new System.Drawing.Size(112, 13);
            // 
            // layoutControlItem6
            // 
            this.layoutControlItem6.Control = this.textEditCodigo;
            this.layoutControlItem6.Location = new System.Drawing.Point(341, 48);
            this.layoutControlItem6.Name = "layoutControlItem6";
            this.layoutControlItem6.Size = new System.Drawing.Size(342, 24);
            this.layoutControlItem6.Text = "Codigo Resultado";
            this.layoutControlItem6.TextSize = new System.Drawing.Size(112, 13);
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.textEditFactura;
            this.layoutControlItem1.Location = new System.Drawing.Point(341, 0);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(342, 24);
            this.layoutControlItem1.Text = "Tipo de Comprobantes:";
            this.layoutControlItem1.TextSize = new System.Drawing.Size(112, 13);
            // 
            // layoutControlItem8
            // 
            this.layoutControlItem8.Control = this.textEditTipoSolicitud;
            this.layoutControlItem8.Location = new System.Drawing.Point(0, 72);
            this.layoutControlItem8.Name = "layoutControlItem8";
            this.layoutControlItem8.Size = new System.Drawing.Size(341, 24);
            this.layoutControlItem8.Text = "Tipo de Solicitud:";
            this.layoutControlItem8.TextSize = new System.Drawing.Size(112, 13);
            // 
            // emptySpaceItem1
            // 
            this.emptySpaceItem1.AllowHotTrack = false;
            this.emptySpaceItem1.Location = new System.Drawing.Point(341, 72);
            this.emptySpaceItem1.Name = "emptySpaceItem1";
            this.emptySpaceItem1.Size = new System.Drawing.Size(342, 24);
            this.emptySpaceItem1.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlItem9
            // 
            this.layoutControlItem9.Control = this.ControlGridControl;
            this.layoutControlItem9.Location = new System.Drawing.Point(0, 168);
            this.layoutControlItem9.Name = "layoutControlItem9";
            this.layoutControlItem9.Size = new System.Drawing.Size(683, 304);
            this.layoutControlItem9.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem9.TextVisible = false;
            // 
            // textEdit1
            // 
            this.textEdit1.Location = new System.Drawing.Point(108, 150);
            this.textEdit1.MenuManager = this.RibbonControl;
            this.textEdit1.Name = "textEdit1";
            this.textEdit1.Properties.AutoHeight = false;
            this.textEdit1.Size = new System.Drawing.Size(286, 22);
            this.textEdit1.TabIndex = 2;
            // 
            // labelControl1
            // 
            this.labelControl1.Location = new System.Drawing.Point(12, 182);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(48, 13);
            this.labelControl1.TabIndex = 3;
            this.labelControl1.Text = "Resultado";
            // 
            // xANC730010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(703, 653);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANC730010.IconOptions.Icon")));
            this.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.Name = "xANC730010";
            this.ProgramadorAutor = "Programador Ejemplo";
            this.ProgramadorUltimaModificación = "11/12/2020";
            this.Text = "Estatus por solicitud";
            this.Load += new System.EventHandler(this.xANC700011cs_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ControlGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ControlGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.memoEditResultado.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditCodigo.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditEstatus.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditFactura.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditFechaInicial.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditFechaInicial.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditFechaFinal.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditFechaFinal.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditIdSolicitud.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditTipoSolicitud.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Root)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem7)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem8)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem9)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEdit1.Properties)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
}
