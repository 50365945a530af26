namespace AuditaNET.Forms.SATWSProcess
{
    partial class xANC640010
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC640010));
            DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem1 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.StartbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.ComprobantesspinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.MonthBarEditItem = new DevExpress.XtraEditors.ComboBoxEdit();
            this.YearBarEditItem = new DevExpress.XtraEditors.SpinEdit();
            this.ComprobantesgridControl = new DevExpress.XtraGrid.GridControl();
            this.bandedGridView1 = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridView();
            this.gridBand5 = new DevExpress.XtraGrid.Views.BandedGrid.GridBand();
            this.bandedGridColumn1 = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.gridBand6 = new DevExpress.XtraGrid.Views.BandedGrid.GridBand();
            this.bandedGridColumn2 = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.bandedGridColumn3 = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.gridBand7 = new DevExpress.XtraGrid.Views.BandedGrid.GridBand();
            this.bandedGridColumn5 = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.bandedGridColumn6 = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.gridBand8 = new DevExpress.XtraGrid.Views.BandedGrid.GridBand();
            this.bandedGridColumn4 = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem1 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.FechagridColumn = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.SATEgridColumn = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.BDEgridColumn = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.EstadogridColumn = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.SATRgridColumn = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.BDRgridColumn = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.gridBand4 = new DevExpress.XtraGrid.Views.BandedGrid.GridBand();
            this.gridBand3 = new DevExpress.XtraGrid.Views.BandedGrid.GridBand();
            this.gridBand2 = new DevExpress.XtraGrid.Views.BandedGrid.GridBand();
            this.gridBand1 = new DevExpress.XtraGrid.Views.BandedGrid.GridBand();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ComprobantesspinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonthBarEditItem.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.YearBarEditItem.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ComprobantesgridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bandedGridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.StartbarButtonItem});
            this.RibbonControl.MaxItemId = 10;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.Size = new System.Drawing.Size(789, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(789, 437);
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
            this.ribbonPage1.Text = "General";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.StartbarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Proceso";
            // 
            // StartbarButtonItem
            // 
            this.StartbarButtonItem.Caption = "Iniciar";
            this.StartbarButtonItem.Id = 9;
            this.StartbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.StartProcess;
            this.StartbarButtonItem.Name = "StartbarButtonItem";
            toolTipTitleItem1.Text = "Iniciar";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Inicia los procesos para el envio de las solicitudes.";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "Fabrikam Soft";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipSeparatorItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.StartbarButtonItem.SuperTip = superToolTip1;
            this.StartbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.StartbarButtonItem_ItemClick);
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.ComprobantesspinEdit);
            this.layoutControl1.Controls.Add(this.MonthBarEditItem);
            this.layoutControl1.Controls.Add(this.YearBarEditItem);
            this.layoutControl1.Controls.Add(this.ComprobantesgridControl);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(577, 159, 650, 400);
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(789, 437);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // ComprobantesspinEdit
            // 
            this.ComprobantesspinEdit.EditValue = new decimal(new int[] {
            10000,
            0,
            0,
            0});
            this.ComprobantesspinEdit.Location = new System.Drawing.Point(476, 12);
            this.ComprobantesspinEdit.MenuManager = this.RibbonControl;
            this.ComprobantesspinEdit.Name = "ComprobantesspinEdit";
            this.ComprobantesspinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.ComprobantesspinEdit.Properties.MaxValue = new decimal(new int[] {
            200000,
            0,
            0,
            0});
            this.ComprobantesspinEdit.Properties.MinValue = new decimal(new int[] {
            1000,
            0,
            0,
            0});
            this.ComprobantesspinEdit.Size = new System.Drawing.Size(87, 20);
            this.ComprobantesspinEdit.StyleController = this.layoutControl1;
            this.ComprobantesspinEdit.TabIndex = 19;
            // 
            // MonthBarEditItem
            // 
            this.MonthBarEditItem.Location = new System.Drawing.Point(282, 12);
            this.MonthBarEditItem.Name = "MonthBarEditItem";
            this.MonthBarEditItem.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.MonthBarEditItem.Properties.Items.AddRange(new object[] {
            "",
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
            this.MonthBarEditItem.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor;
            this.MonthBarEditItem.Size = new System.Drawing.Size(103, 20);
            this.MonthBarEditItem.StyleController = this.layoutControl1;
            this.MonthBarEditItem.TabIndex = 18;
            // 
            // YearBarEditItem
            // 
            this.YearBarEditItem.EditValue = new decimal(new int[] {
            2000,
            0,
            0,
            0});
            this.YearBarEditItem.Location = new System.Drawing.Point(99, 12);
            this.YearBarEditItem.Name = "YearBarEditItem";
            this.YearBarEditItem.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.YearBarEditItem.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.YearBarEditItem.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.YearBarEditItem.Properties.IsFloatValue = false;
            this.YearBarEditItem.Properties.Mask.EditMask = "N00";
            this.YearBarEditItem.Properties.MaxLength = 4;
            this.YearBarEditItem.Properties.MaxValue = new decimal(new int[] {
            2100,
            0,
            0,
            0});
            this.YearBarEditItem.Properties.MinValue = new decimal(new int[] {
            2000,
            0,
            0,
            0});
            this.YearBarEditItem.Size = new System.Drawing.Size(92, 20);
            this.YearBarEditItem.StyleController = this.layoutControl1;
            this.YearBarEditItem.TabIndex = 17;
            // 
            // ComprobantesgridControl
            // 
            this.ComprobantesgridControl.Location = new System.Drawing.Point(12, 36);
            this.ComprobantesgridControl.MainView = this.bandedGridView1;
            this.ComprobantesgridControl.MenuManager = this.RibbonControl;
            this.ComprobantesgridControl.Name = "ComprobantesgridControl";
            this.ComprobantesgridControl.Size = new System.Drawing.Size(765, 389);
            this.ComprobantesgridControl.TabIndex = 4;
            this.ComprobantesgridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.bandedGridView1});
            // 
            // bandedGridView1
            // 
            this.bandedGridView1.Bands.AddRange(new DevExpress.XtraGrid.Views.BandedGrid.GridBand[] {
            this.gridBand5,
            this.gridBand6,
            this.gridBand7,
            this.gridBand8});
            this.bandedGridView1.Columns.AddRange(new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn[] {
            this.bandedGridColumn1,
            this.bandedGridColumn2,
            this.bandedGridColumn3,
            this.bandedGridColumn4,
            this.bandedGridColumn5,
            this.bandedGridColumn6});
            this.bandedGridView1.GridControl = this.ComprobantesgridControl;
            this.bandedGridView1.Name = "bandedGridView1";
            // 
            // gridBand5
            // 
            this.gridBand5.Columns.Add(this.bandedGridColumn1);
            this.gridBand5.Name = "gridBand5";
            this.gridBand5.VisibleIndex = 0;
            this.gridBand5.Width = 75;
            // 
            // bandedGridColumn1
            // 
            this.bandedGridColumn1.Caption = "Fecha";
            this.bandedGridColumn1.FieldName = "Fecha";
            this.bandedGridColumn1.Name = "bandedGridColumn1";
            this.bandedGridColumn1.Visible = true;
            // 
            // gridBand6
            // 
            this.gridBand6.Caption = "SAT";
            this.gridBand6.Columns.Add(this.bandedGridColumn2);
            this.gridBand6.Columns.Add(this.bandedGridColumn3);
            this.gridBand6.Name = "gridBand6";
            this.gridBand6.VisibleIndex = 1;
            this.gridBand6.Width = 150;
            // 
            // bandedGridColumn2
            // 
            this.bandedGridColumn2.Caption = "Emitidos";
            this.bandedGridColumn2.FieldName = "SATE";
            this.bandedGridColumn2.Name = "bandedGridColumn2";
            this.bandedGridColumn2.Visible = true;
            // 
            // bandedGridColumn3
            // 
            this.bandedGridColumn3.Caption = "Recibidos";
            this.bandedGridColumn3.FieldName = "SATR";
            this.bandedGridColumn3.Name = "bandedGridColumn3";
            this.bandedGridColumn3.Visible = true;
            // 
            // gridBand7
            // 
            this.gridBand7.Caption = "BD";
            this.gridBand7.Columns.Add(this.bandedGridColumn5);
            this.gridBand7.Columns.Add(this.bandedGridColumn6);
            this.gridBand7.Name = "gridBand7";
            this.gridBand7.VisibleIndex = 2;
            this.gridBand7.Width = 150;
            // 
            // bandedGridColumn5
            // 
            this.bandedGridColumn5.Caption = "Emitidos";
            this.bandedGridColumn5.FieldName = "BDE";
            this.bandedGridColumn5.Name = "bandedGridColumn5";
            this.bandedGridColumn5.Visible = true;
            // 
            // bandedGridColumn6
            // 
            this.bandedGridColumn6.Caption = "Recibidos";
            this.bandedGridColumn6.FieldName = "BDR";
            this.bandedGridColumn6.Name = "bandedGridColumn6";
            this.bandedGridColumn6.Visible = true;
            // 
            // gridBand8
            // 
            this.gridBand8.Columns.Add(this.bandedGridColumn4);
            this.gridBand8.Name = "gridBand8";
            this.gridBand8.VisibleIndex = 3;
            this.gridBand8.Width = 75;
            // 
            // bandedGridColumn4
            // 
            this.bandedGridColumn4.Caption = "Estado";
            this.bandedGridColumn4.FieldName = "Estado";
            this.bandedGridColumn4.Name = "bandedGridColumn4";
            this.bandedGridColumn4.Visible = true;
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1,
            this.layoutControlItem4,
            this.layoutControlItem3,
            this.layoutControlItem2,
            this.emptySpaceItem1});
            this.layoutControlGroup1.Name = "Root";
            this.layoutControlGroup1.Size = new System.Drawing.Size(789, 437);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.ComprobantesgridControl;
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 24);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(769, 393);
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.Control = this.YearBarEditItem;
            this.layoutControlItem4.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Size = new System.Drawing.Size(183, 24);
            this.layoutControlItem4.Text = "Año: ";
            this.layoutControlItem4.TextSize = new System.Drawing.Size(84, 13);
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.MonthBarEditItem;
            this.layoutControlItem3.Location = new System.Drawing.Point(183, 0);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(194, 24);
            this.layoutControlItem3.Text = "Mes: ";
            this.layoutControlItem3.TextSize = new System.Drawing.Size(84, 13);
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.ComprobantesspinEdit;
            this.layoutControlItem2.Location = new System.Drawing.Point(377, 0);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(178, 24);
            this.layoutControlItem2.Text = "CFDI por solicitud";
            this.layoutControlItem2.TextSize = new System.Drawing.Size(84, 13);
            // 
            // emptySpaceItem1
            // 
            this.emptySpaceItem1.AllowHotTrack = false;
            this.emptySpaceItem1.Location = new System.Drawing.Point(555, 0);
            this.emptySpaceItem1.Name = "emptySpaceItem1";
            this.emptySpaceItem1.Size = new System.Drawing.Size(214, 24);
            this.emptySpaceItem1.TextSize = new System.Drawing.Size(0, 0);
            // 
            // FechagridColumn
            // 
            this.FechagridColumn.Caption = "Fecha";
            this.FechagridColumn.FieldName = "Fecha";
            this.FechagridColumn.Name = "FechagridColumn";
            this.FechagridColumn.OptionsColumn.AllowEdit = false;
            this.FechagridColumn.OptionsColumn.ReadOnly = true;
            this.FechagridColumn.Visible = true;
            // 
            // SATEgridColumn
            // 
            this.SATEgridColumn.Caption = "Emitidos";
            this.SATEgridColumn.FieldName = "SATE";
            this.SATEgridColumn.Name = "SATEgridColumn";
            this.SATEgridColumn.OptionsColumn.AllowEdit = false;
            this.SATEgridColumn.OptionsColumn.ReadOnly = true;
            this.SATEgridColumn.Visible = true;
            // 
            // BDEgridColumn
            // 
            this.BDEgridColumn.Caption = "Emitidos";
            this.BDEgridColumn.FieldName = "BDE";
            this.BDEgridColumn.Name = "BDEgridColumn";
            this.BDEgridColumn.OptionsColumn.AllowEdit = false;
            this.BDEgridColumn.OptionsColumn.ReadOnly = true;
            this.BDEgridColumn.Visible = true;
            // 
            // EstadogridColumn
            // 
            this.EstadogridColumn.Caption = "Estado";
            this.EstadogridColumn.FieldName = "Estado";
            this.EstadogridColumn.Name = "EstadogridColumn";
            this.EstadogridColumn.OptionsColumn.AllowEdit = false;
            this.EstadogridColumn.OptionsColumn.ReadOnly = true;
            this.EstadogridColumn.Visible = true;
            // 
            // SATRgridColumn
            // 
            this.SATRgridColumn.Caption = "Recibidos";
            this.SATRgridColumn.FieldName = "SATR";
            this.SATRgridColumn.Name = "SATRgridColumn";
            this.SATRgridColumn.Visible = true;
            // 
            // BDRgridColumn
            // 
            this.BDRgridColumn.Caption = "Recibidos";
            this.BDRgridColumn.FieldName = "BDR";
            this.BDRgridColumn.Name = "BDRgridColumn";
            this.BDRgridColumn.Visible = true;
            // 
            // gridBand4
            // 
            this.gridBand4.Columns.Add(this.EstadogridColumn);
            this.gridBand4.Name = "gridBand4";
            this.gridBand4.VisibleIndex = -1;
            this.gridBand4.Width = 75;
            // 
            // gridBand3
            // 
            this.gridBand3.AppearanceHeader.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.gridBand3.AppearanceHeader.Options.UseFont = true;
            this.gridBand3.Caption = "BD";
            this.gridBand3.Columns.Add(this.BDEgridColumn);
            this.gridBand3.Columns.Add(this.BDRgridColumn);
            this.gridBand3.Name = "gridBand3";
            this.gridBand3.VisibleIndex = -1;
            this.gridBand3.Width = 150;
            // 
            // gridBand2
            // 
            this.gridBand2.AppearanceHeader.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.gridBand2.AppearanceHeader.Options.UseFont = true;
            this.gridBand2.Caption = "SAT";
            this.gridBand2.Columns.Add(this.SATEgridColumn);
            this.gridBand2.Columns.Add(this.SATRgridColumn);
            this.gridBand2.Name = "gridBand2";
            this.gridBand2.VisibleIndex = -1;
            this.gridBand2.Width = 150;
            // 
            // gridBand1
            // 
            this.gridBand1.Columns.Add(this.FechagridColumn);
            this.gridBand1.Name = "gridBand1";
            this.gridBand1.VisibleIndex = -1;
            this.gridBand1.Width = 75;
            // 
            // xANC640010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(789, 598);
            this.DescripcionFormulario = "Realiza el envio de solicitudes para los dias que aun no se hallan descargado.";
            this.FechaCreacionFormulario = new System.DateTime(2019, 9, 17, 0, 0, 0, 0);
            this.KeyPreview = true;
            this.Name = "xANC640010";
            this.ProgramadorAutor = "Carlos Ejemplo";
            this.Text = "Envio Automatico de Solicitudes [WS]";
            this.Load += new System.EventHandler(this.xANC640010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ComprobantesspinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonthBarEditItem.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.YearBarEditItem.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ComprobantesgridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bandedGridView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private DevExpress.XtraBars.BarButtonItem StartbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraEditors.SpinEdit ComprobantesspinEdit;
        internal DevExpress.XtraEditors.ComboBoxEdit MonthBarEditItem;
        internal DevExpress.XtraEditors.SpinEdit YearBarEditItem;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem1;
        private DevExpress.XtraGrid.GridControl ComprobantesgridControl;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridView bandedGridView1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn FechagridColumn;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn SATEgridColumn;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn BDEgridColumn;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn EstadogridColumn;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn SATRgridColumn;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn BDRgridColumn;
        private DevExpress.XtraGrid.Views.BandedGrid.GridBand gridBand4;
        private DevExpress.XtraGrid.Views.BandedGrid.GridBand gridBand3;
        private DevExpress.XtraGrid.Views.BandedGrid.GridBand gridBand2;
        private DevExpress.XtraGrid.Views.BandedGrid.GridBand gridBand1;
        private DevExpress.XtraGrid.Views.BandedGrid.GridBand gridBand5;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn bandedGridColumn1;
        private DevExpress.XtraGrid.Views.BandedGrid.GridBand gridBand6;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn bandedGridColumn2;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn bandedGridColumn3;
        private DevExpress.XtraGrid.Views.BandedGrid.GridBand gridBand7;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn bandedGridColumn5;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn bandedGridColumn6;
        private DevExpress.XtraGrid.Views.BandedGrid.GridBand gridBand8;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn bandedGridColumn4;
    }
}
