namespace AuditaNET.Forms.SATWSProcess
{
    partial class xANC650010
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
            DevExpress.Utils.SuperToolTip superToolTip4 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem7 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem5 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem4 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem8 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip5 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem9 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem4 = new DevExpress.Utils.ToolTipItem();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC650010));
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem5 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem10 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.XtraEditors.TableLayout.TableColumnDefinition tableColumnDefinition1 = new DevExpress.XtraEditors.TableLayout.TableColumnDefinition();
            DevExpress.XtraEditors.TableLayout.TableColumnDefinition tableColumnDefinition2 = new DevExpress.XtraEditors.TableLayout.TableColumnDefinition();
            DevExpress.XtraEditors.TableLayout.TableColumnDefinition tableColumnDefinition3 = new DevExpress.XtraEditors.TableLayout.TableColumnDefinition();
            DevExpress.XtraEditors.TableLayout.TableRowDefinition tableRowDefinition1 = new DevExpress.XtraEditors.TableLayout.TableRowDefinition();
            DevExpress.XtraEditors.TableLayout.TableRowDefinition tableRowDefinition2 = new DevExpress.XtraEditors.TableLayout.TableRowDefinition();
            DevExpress.XtraEditors.TableLayout.TableRowDefinition tableRowDefinition3 = new DevExpress.XtraEditors.TableLayout.TableRowDefinition();
            DevExpress.XtraEditors.TableLayout.TableSpan tableSpan1 = new DevExpress.XtraEditors.TableLayout.TableSpan();
            DevExpress.XtraGrid.Views.Tile.TileViewItemElement tileViewItemElement1 = new DevExpress.XtraGrid.Views.Tile.TileViewItemElement();
            DevExpress.XtraGrid.Views.Tile.TileViewItemElement tileViewItemElement2 = new DevExpress.XtraGrid.Views.Tile.TileViewItemElement();
            DevExpress.XtraGrid.Views.Tile.TileViewItemElement tileViewItemElement3 = new DevExpress.XtraGrid.Views.Tile.TileViewItemElement();
            DevExpress.XtraGrid.Views.Tile.TileViewItemElement tileViewItemElement4 = new DevExpress.XtraGrid.Views.Tile.TileViewItemElement();
            DevExpress.XtraGrid.Views.Tile.TileViewItemElement tileViewItemElement5 = new DevExpress.XtraGrid.Views.Tile.TileViewItemElement();
            DevExpress.XtraGrid.Views.Tile.TileViewItemElement tileViewItemElement6 = new DevExpress.XtraGrid.Views.Tile.TileViewItemElement();
            DevExpress.XtraGrid.Views.Tile.TileViewItemElement tileViewItemElement7 = new DevExpress.XtraGrid.Views.Tile.TileViewItemElement();
            this.FechaInicialgridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.FechaFinalgridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.FechaSolicitudgridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.IdSolicitudgridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.EstatusAuditanetgridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.TipoComprobanteSolicitudtileViewColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.ColorStatustileViewColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup3 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ActualizarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.DetallesbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.CorreobarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageGroup2 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.RecuperarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.CentralizadabarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ExcelbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.RFClabelControl = new DevExpress.XtraEditors.LabelControl();
            this.SolicitudesgridControl = new DevExpress.XtraGrid.GridControl();
            this.tileView1 = new DevExpress.XtraGrid.Views.Tile.TileView();
            this.IdgridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.RFCSolicitantegridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.RFCEmisorgridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.RFCReceptorgridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.TipoSolicitudgridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.CodigoEstatusgridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.MensajegridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.NumeroVerifgridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.ImpClientesgridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.ImpProvgridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.ImpProdgridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.ImpEmpleagridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.ImpSupProdgridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.ImpEmpProdgridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.OverwritegridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.KeepFilesgridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.NumeroCFDIgridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.PriorColagridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.VisualInmediatgridColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.EstatusGeneraltileViewColumn = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.tileViewColumn1 = new DevExpress.XtraGrid.Columns.TileViewColumn();
            this.EmpresaListcomboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.AgenciaslookUpEdit = new DevExpress.XtraEditors.LookUpEdit();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudesgridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tileView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EmpresaListcomboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AgenciaslookUpEdit.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.ActualizarbarButtonItem,
            this.DetallesbarButtonItem,
            this.CorreobarButtonItem,
            this.CentralizadabarButtonItem,
            this.RecuperarbarButtonItem,
            this.ExcelbarButtonItem});
            this.RibbonControl.MaxItemId = 15;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.Size = new System.Drawing.Size(811, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.AgenciaslookUpEdit);
            this.ClientPanel.Controls.Add(this.EmpresaListcomboBoxEdit);
            this.ClientPanel.Controls.Add(this.RFClabelControl);
            this.ClientPanel.Controls.Add(this.SolicitudesgridControl);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(811, 438);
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
            // FechaInicialgridColumn
            // 
            this.FechaInicialgridColumn.Caption = "De";
            this.FechaInicialgridColumn.FieldName = "FechaInicial";
            this.FechaInicialgridColumn.Name = "FechaInicialgridColumn";
            this.FechaInicialgridColumn.OptionsColumn.AllowEdit = false;
            this.FechaInicialgridColumn.OptionsColumn.ReadOnly = true;
            this.FechaInicialgridColumn.OptionsColumn.ShowCaption = true;
            this.FechaInicialgridColumn.Visible = true;
            this.FechaInicialgridColumn.VisibleIndex = 4;
            // 
            // FechaFinalgridColumn
            // 
            this.FechaFinalgridColumn.Caption = "Hasta";
            this.FechaFinalgridColumn.FieldName = "FechaFinal";
            this.FechaFinalgridColumn.Name = "FechaFinalgridColumn";
            this.FechaFinalgridColumn.OptionsColumn.AllowEdit = false;
            this.FechaFinalgridColumn.OptionsColumn.ReadOnly = true;
            this.FechaFinalgridColumn.OptionsColumn.ShowCaption = true;
            this.FechaFinalgridColumn.Visible = true;
            this.FechaFinalgridColumn.VisibleIndex = 5;
            // 
            // FechaSolicitudgridColumn
            // 
            this.FechaSolicitudgridColumn.AppearanceHeader.ForeColor = System.Drawing.Color.Transparent;
            this.FechaSolicitudgridColumn.AppearanceHeader.Options.UseForeColor = true;
            this.FechaSolicitudgridColumn.Caption = "Solicitud";
            this.FechaSolicitudgridColumn.FieldName = "FechaSolicitud";
            this.FechaSolicitudgridColumn.Name = "FechaSolicitudgridColumn";
            this.FechaSolicitudgridColumn.OptionsColumn.AllowEdit = false;
            this.FechaSolicitudgridColumn.OptionsColumn.ReadOnly = true;
            this.FechaSolicitudgridColumn.OptionsColumn.ShowCaption = true;
            this.FechaSolicitudgridColumn.Visible = true;
            this.FechaSolicitudgridColumn.VisibleIndex = 3;
            // 
            // IdSolicitudgridColumn
            // 
            this.IdSolicitudgridColumn.Caption = "Id Solicitud";
            this.IdSolicitudgridColumn.FieldName = "IdSolicitud";
            this.IdSolicitudgridColumn.Name = "IdSolicitudgridColumn";
            this.IdSolicitudgridColumn.OptionsColumn.AllowEdit = false;
            this.IdSolicitudgridColumn.OptionsColumn.ReadOnly = true;
            this.IdSolicitudgridColumn.Visible = true;
            this.IdSolicitudgridColumn.VisibleIndex = 9;
            // 
            // EstatusAuditanetgridColumn
            // 
            this.EstatusAuditanetgridColumn.Caption = "Estatus";
            this.EstatusAuditanetgridColumn.FieldName = "EstatusAuditaNET";
            this.EstatusAuditanetgridColumn.Name = "EstatusAuditanetgridColumn";
            this.EstatusAuditanetgridColumn.OptionsColumn.AllowEdit = false;
            this.EstatusAuditanetgridColumn.OptionsColumn.ReadOnly = true;
            this.EstatusAuditanetgridColumn.OptionsColumn.ShowCaption = true;
            this.EstatusAuditanetgridColumn.Visible = true;
            this.EstatusAuditanetgridColumn.VisibleIndex = 12;
            // 
            // TipoComprobanteSolicitudtileViewColumn
            // 
            this.TipoComprobanteSolicitudtileViewColumn.Caption = "Comprobantes";
            this.TipoComprobanteSolicitudtileViewColumn.FieldName = "TipoComprobanteSolicitud";
            this.TipoComprobanteSolicitudtileViewColumn.Name = "TipoComprobanteSolicitudtileViewColumn";
            this.TipoComprobanteSolicitudtileViewColumn.Visible = true;
            this.TipoComprobanteSolicitudtileViewColumn.VisibleIndex = 26;
            // 
            // ColorStatustileViewColumn
            // 
            this.ColorStatustileViewColumn.AppearanceHeader.ForeColor = System.Drawing.Color.Transparent;
            this.ColorStatustileViewColumn.AppearanceHeader.Options.UseForeColor = true;
            this.ColorStatustileViewColumn.Caption = ".";
            this.ColorStatustileViewColumn.FieldName = "ColorStatus";
            this.ColorStatustileViewColumn.Name = "ColorStatustileViewColumn";
            this.ColorStatustileViewColumn.Visible = true;
            this.ColorStatustileViewColumn.VisibleIndex = 1;
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup3,
            this.ribbonPageGroup1,
            this.ribbonPageGroup2});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Opciones";
            // 
            // ribbonPageGroup3
            // 
            this.ribbonPageGroup3.ItemLinks.Add(this.ActualizarbarButtonItem);
            this.ribbonPageGroup3.Name = "ribbonPageGroup3";
            this.ribbonPageGroup3.Text = "General";
            this.ribbonPageGroup3.Visible = false;
            // 
            // ActualizarbarButtonItem
            // 
            this.ActualizarbarButtonItem.Caption = "Actualizar";
            this.ActualizarbarButtonItem.Id = 9;
            this.ActualizarbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.update;
            this.ActualizarbarButtonItem.Name = "ActualizarbarButtonItem";
            toolTipTitleItem1.Text = "Actualizar";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Actualiza los registros de la tabla.";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "RalleNia";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipSeparatorItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.ActualizarbarButtonItem.SuperTip = superToolTip1;
            this.ActualizarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ActualizarbarButtonItem_ItemClick);
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.DetallesbarButtonItem);
            this.ribbonPageGroup1.ItemLinks.Add(this.CorreobarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Herramientas";
            this.ribbonPageGroup1.Visible = false;
            // 
            // DetallesbarButtonItem
            // 
            this.DetallesbarButtonItem.Caption = "Ver Resumen";
            this.DetallesbarButtonItem.Id = 10;
            this.DetallesbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._4;
            this.DetallesbarButtonItem.Name = "DetallesbarButtonItem";
            toolTipTitleItem3.Text = "Ver Resumen";
            toolTipItem2.LeftIndent = 6;
            toolTipItem2.Text = "Permite observar el resumen correspondiente a la solicitud seleccionada.\r\nNota: Solo para solicitudes con el estatus guardado.";
            toolTipTitleItem4.LeftIndent = 6;
            toolTipTitleItem4.Text = "RalleNia";
            superToolTip2.Items.Add(toolTipTitleItem3);
            superToolTip2.Items.Add(toolTipItem2);
            superToolTip2.Items.Add(toolTipSeparatorItem2);
            superToolTip2.Items.Add(toolTipTitleItem4);
            this.DetallesbarButtonItem.SuperTip = superToolTip2;
            this.DetallesbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ResumenButtonItem_ItemClick);
            // 
            // CorreobarButtonItem
            // 
            this.CorreobarButtonItem.Caption = "Enviar x Correo";
            this.CorreobarButtonItem.Id = 11;
            this.CorreobarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.Email_Send;
            this.CorreobarButtonItem.Name = "CorreobarButtonItem";
            toolTipTitleItem5.Text = "Enviar x Correo";
            toolTipItem3.LeftIndent = 6;
            toolTipItem3.Text = "Abre una ventana donde se permite ingresar un correo electronico.";
            toolTipTitleItem6.LeftIndent = 6;
            toolTipTitleItem6.Text = "RalleNia";
            superToolTip3.Items.Add(toolTipTitleItem5);
            superToolTip3.Items.Add(toolTipItem3);
            superToolTip3.Items.Add(toolTipSeparatorItem3);
            superToolTip3.Items.Add(toolTipTitleItem6);
            this.CorreobarButtonItem.SuperTip = superToolTip3;
            this.CorreobarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.CorreobarButtonItem_ItemClick);
            // 
            // ribbonPageGroup2
            // 
            this.ribbonPageGroup2.ItemLinks.Add(this.RecuperarbarButtonItem);
            this.ribbonPageGroup2.ItemLinks.Add(this.CentralizadabarButtonItem);
            this.ribbonPageGroup2.ItemLinks.Add(this.ExcelbarButtonItem);
            this.ribbonPageGroup2.Name = "ribbonPageGroup2";
            this.ribbonPageGroup2.Text = "Servidor Central";
            this.ribbonPageGroup2.Visible = false;
            // 
            // RecuperarbarButtonItem
            // 
            this.RecuperarbarButtonItem.Caption = "Recuperar";
            this.RecuperarbarButtonItem.Id = 13;
            this.RecuperarbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.Save_icon;
            this.RecuperarbarButtonItem.Name = "RecuperarbarButtonItem";
            toolTipTitleItem7.Text = "Recuperar";
            toolTipItem5.LeftIndent = 6;
            toolTipItem5.Text = "Permite al usuario recuperar los paquetes de la solicitud en base a los respaldos.";
            toolTipTitleItem8.LeftIndent = 6;
            toolTipTitleItem8.Text = "RalleNia";
            superToolTip4.Items.Add(toolTipTitleItem7);
            superToolTip4.Items.Add(toolTipItem5);
            superToolTip4.Items.Add(toolTipSeparatorItem4);
            superToolTip4.Items.Add(toolTipTitleItem8);
            this.RecuperarbarButtonItem.SuperTip = superToolTip4;
            this.RecuperarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.RecuperarbarButtonItem_ItemClick);
            // 
            // CentralizadabarButtonItem
            // 
            this.CentralizadabarButtonItem.Caption = "Enviar al Servidor";
            this.CentralizadabarButtonItem.Id = 12;
            this.CentralizadabarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.if_application_get_35652;
            this.CentralizadabarButtonItem.Name = "CentralizadabarButtonItem";
            toolTipTitleItem9.Text = "Enviar al Servidor";
            toolTipItem4.LeftIndent = 6;
            toolTipItem4.Text = resources.GetString("toolTipItem4.Text");
            toolTipTitleItem10.LeftIndent = 6;
            toolTipTitleItem10.Text = "RalleNia";
            superToolTip5.Items.Add(toolTipTitleItem9);
            superToolTip5.Items.Add(toolTipItem4);
            superToolTip5.Items.Add(toolTipSeparatorItem5);
            superToolTip5.Items.Add(toolTipTitleItem10);
            this.CentralizadabarButtonItem.SuperTip = superToolTip5;
            this.CentralizadabarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.CentralizadabarButtonItem_ItemClick);
            // 
            // ExcelbarButtonItem
            // 
            this.ExcelbarButtonItem.Caption = "Exportar";
            this.ExcelbarButtonItem.Id = 14;
            this.ExcelbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._2;
            this.ExcelbarButtonItem.Name = "ExcelbarButtonItem";
            this.ExcelbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExcelbarButtonItem_ItemClick);
            // 
            // RFClabelControl
            // 
            this.RFClabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.RFClabelControl.Appearance.Options.UseFont = true;
            this.RFClabelControl.Location = new System.Drawing.Point(314, 3);
            this.RFClabelControl.Name = "RFClabelControl";
            this.RFClabelControl.Size = new System.Drawing.Size(75, 13);
            this.RFClabelControl.TabIndex = 1;
            this.RFClabelControl.Text = "labelControl1";
            // 
            // SolicitudesgridControl
            // 
            this.SolicitudesgridControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.SolicitudesgridControl.Location = new System.Drawing.Point(0, 0);
            this.SolicitudesgridControl.MainView = this.tileView1;
            this.SolicitudesgridControl.MenuManager = this.RibbonControl;
            this.SolicitudesgridControl.Name = "SolicitudesgridControl";
            this.SolicitudesgridControl.Size = new System.Drawing.Size(811, 438);
            this.SolicitudesgridControl.TabIndex = 2;
            this.SolicitudesgridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.tileView1});
            // 
            // tileView1
            // 
            this.tileView1.Appearance.ItemFocused.BackColor = System.Drawing.Color.Transparent;
            this.tileView1.Appearance.ItemFocused.Options.UseBackColor = true;
            this.tileView1.Appearance.ItemHovered.BackColor = System.Drawing.Color.Transparent;
            this.tileView1.Appearance.ItemHovered.Options.UseBackColor = true;
            this.tileView1.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.IdgridColumn,
            this.FechaSolicitudgridColumn,
            this.FechaInicialgridColumn,
            this.FechaFinalgridColumn,
            this.RFCSolicitantegridColumn,
            this.RFCEmisorgridColumn,
            this.RFCReceptorgridColumn,
            this.TipoSolicitudgridColumn,
            this.IdSolicitudgridColumn,
            this.CodigoEstatusgridColumn,
            this.MensajegridColumn,
            this.EstatusAuditanetgridColumn,
            this.NumeroVerifgridColumn,
            this.ImpClientesgridColumn,
            this.ImpProvgridColumn,
            this.ImpProdgridColumn,
            this.ImpEmpleagridColumn,
            this.ImpSupProdgridColumn,
            this.ImpEmpProdgridColumn,
            this.OverwritegridColumn,
            this.KeepFilesgridColumn,
            this.NumeroCFDIgridColumn,
            this.PriorColagridColumn,
            this.VisualInmediatgridColumn,
            this.EstatusGeneraltileViewColumn,
            this.TipoComprobanteSolicitudtileViewColumn,
            this.ColorStatustileViewColumn,
            this.tileViewColumn1});
            this.tileView1.ColumnSet.GroupColumn = this.EstatusGeneraltileViewColumn;
            this.tileView1.FocusBorderColor = System.Drawing.Color.FromArgb(((int)(((byte)(224)))), ((int)(((byte)(224)))), ((int)(((byte)(224)))));
            this.tileView1.GridControl = this.SolicitudesgridControl;
            this.tileView1.Name = "tileView1";
            this.tileView1.OptionsTiles.AllowItemHover = true;
            this.tileView1.OptionsTiles.IndentBetweenGroups = 61;
            this.tileView1.OptionsTiles.IndentBetweenItems = 4;
            this.tileView1.OptionsTiles.LayoutMode = DevExpress.XtraGrid.Views.Tile.TileViewLayoutMode.List;
            this.tileView1.OptionsTiles.Padding = new System.Windows.Forms.Padding(20);
            this.tileView1.OptionsTiles.RowCount = 0;
            this.tileView1.OptionsTiles.VerticalContentAlignment = DevExpress.Utils.VertAlignment.Top;
            this.tileView1.SortInfo.AddRange(new DevExpress.XtraGrid.Columns.GridColumnSortInfo[] {
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.EstatusGeneraltileViewColumn, DevExpress.Data.ColumnSortOrder.Ascending)});
            this.tileView1.TileColumns.Add(tableColumnDefinition1);
            this.tileView1.TileColumns.Add(tableColumnDefinition2);
            this.tileView1.TileColumns.Add(tableColumnDefinition3);
            this.tileView1.TileRows.Add(tableRowDefinition1);
            this.tileView1.TileRows.Add(tableRowDefinition2);
            this.tileView1.TileRows.Add(tableRowDefinition3);
            tableSpan1.ColumnSpan = 3;
            tableSpan1.RowIndex = 2;
            this.tileView1.TileSpans.Add(tableSpan1);
            tileViewItemElement1.Appearance.Hovered.BackColor = System.Drawing.Color.Transparent;
            tileViewItemElement1.Appearance.Hovered.Options.UseBackColor = true;
            tileViewItemElement1.Appearance.Normal.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            tileViewItemElement1.Appearance.Normal.ForeColor = System.Drawing.Color.DimGray;
            tileViewItemElement1.Appearance.Normal.Options.UseFont = true;
            tileViewItemElement1.Appearance.Normal.Options.UseForeColor = true;
            tileViewItemElement1.Column = this.FechaInicialgridColumn;
            tileViewItemElement1.ColumnIndex = 1;
            tileViewItemElement1.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter;
            tileViewItemElement1.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.ZoomInside;
            tileViewItemElement1.Text = "FechaInicialgridColumn";
            tileViewItemElement1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter;
            tileViewItemElement2.Appearance.Normal.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            tileViewItemElement2.Appearance.Normal.ForeColor = System.Drawing.Color.DimGray;
            tileViewItemElement2.Appearance.Normal.Options.UseFont = true;
            tileViewItemElement2.Appearance.Normal.Options.UseForeColor = true;
            tileViewItemElement2.Column = this.FechaFinalgridColumn;
            tileViewItemElement2.ColumnIndex = 2;
            tileViewItemElement2.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter;
            tileViewItemElement2.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.ZoomInside;
            tileViewItemElement2.Text = "FechaFinalgridColumn";
            tileViewItemElement2.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter;
            tileViewItemElement3.Appearance.Normal.ForeColor = System.Drawing.Color.DimGray;
            tileViewItemElement3.Appearance.Normal.Options.UseForeColor = true;
            tileViewItemElement3.Column = this.FechaSolicitudgridColumn;
            tileViewItemElement3.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter;
            tileViewItemElement3.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.ZoomInside;
            tileViewItemElement3.RowIndex = 1;
            tileViewItemElement3.Text = "FechaSolicitudgridColumn";
            tileViewItemElement3.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter;
            tileViewItemElement4.Appearance.Normal.ForeColor = System.Drawing.Color.DimGray;
            tileViewItemElement4.Appearance.Normal.Options.UseForeColor = true;
            tileViewItemElement4.Column = this.IdSolicitudgridColumn;
            tileViewItemElement4.ColumnIndex = 1;
            tileViewItemElement4.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter;
            tileViewItemElement4.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.ZoomInside;
            tileViewItemElement4.RowIndex = 2;
            tileViewItemElement4.Text = "IdSolicitudgridColumn";
            tileViewItemElement4.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter;
            tileViewItemElement5.Appearance.Normal.ForeColor = System.Drawing.Color.DimGray;
            tileViewItemElement5.Appearance.Normal.Options.UseForeColor = true;
            tileViewItemElement5.Column = this.EstatusAuditanetgridColumn;
            tileViewItemElement5.ColumnIndex = 2;
            tileViewItemElement5.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter;
            tileViewItemElement5.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.ZoomInside;
            tileViewItemElement5.RowIndex = 1;
            tileViewItemElement5.Text = "EstatusAuditanetgridColumn";
            tileViewItemElement5.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter;
            tileViewItemElement6.Appearance.Normal.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            tileViewItemElement6.Appearance.Normal.ForeColor = System.Drawing.Color.DimGray;
            tileViewItemElement6.Appearance.Normal.Options.UseFont = true;
            tileViewItemElement6.Appearance.Normal.Options.UseForeColor = true;
            tileViewItemElement6.Column = this.TipoComprobanteSolicitudtileViewColumn;
            tileViewItemElement6.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter;
            tileViewItemElement6.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.ZoomInside;
            tileViewItemElement6.Text = "TipoComprobanteSolicitudtileViewColumn";
            tileViewItemElement6.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter;
            tileViewItemElement7.Appearance.Hovered.ForeColor = System.Drawing.Color.Transparent;
            tileViewItemElement7.Appearance.Hovered.Options.UseForeColor = true;
            tileViewItemElement7.Appearance.Normal.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(128)))), ((int)(((byte)(128)))));
            tileViewItemElement7.Appearance.Normal.ForeColor = System.Drawing.Color.Transparent;
            tileViewItemElement7.Appearance.Normal.Options.UseBackColor = true;
            tileViewItemElement7.Appearance.Normal.Options.UseForeColor = true;
            tileViewItemElement7.Appearance.Pressed.ForeColor = System.Drawing.Color.Transparent;
            tileViewItemElement7.Appearance.Pressed.Options.UseForeColor = true;
            tileViewItemElement7.Appearance.Selected.ForeColor = System.Drawing.Color.Transparent;
            tileViewItemElement7.Appearance.Selected.Options.UseForeColor = true;
            tileViewItemElement7.Column = this.ColorStatustileViewColumn;
            tileViewItemElement7.RowIndex = 1;
            tileViewItemElement7.StretchVertical = true;
            tileViewItemElement7.Text = "ColorStatustileViewColumn";
            tileViewItemElement7.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.BottomLeft;
            tileViewItemElement7.TextLocation = new System.Drawing.Point(-11, 0);
            tileViewItemElement7.Width = 4;
            this.tileView1.TileTemplate.Add(tileViewItemElement1);
            this.tileView1.TileTemplate.Add(tileViewItemElement2);
            this.tileView1.TileTemplate.Add(tileViewItemElement3);
            this.tileView1.TileTemplate.Add(tileViewItemElement4);
            this.tileView1.TileTemplate.Add(tileViewItemElement5);
            this.tileView1.TileTemplate.Add(tileViewItemElement6);
            this.tileView1.TileTemplate.Add(tileViewItemElement7);
            this.tileView1.ItemRightClick += new DevExpress.XtraGrid.Views.Tile.TileViewItemClickEventHandler(this.tileView1_ItemRightClick);
            this.tileView1.ItemCustomize += new DevExpress.XtraGrid.Views.Tile.TileViewItemCustomizeEventHandler(this.tileView1_ItemCustomize);
            // 
            // IdgridColumn
            // 
            this.IdgridColumn.Caption = "Id";
            this.IdgridColumn.FieldName = "Id";
            this.IdgridColumn.Name = "IdgridColumn";
            this.IdgridColumn.OptionsColumn.AllowEdit = false;
            this.IdgridColumn.OptionsColumn.ReadOnly = true;
            this.IdgridColumn.Visible = true;
            this.IdgridColumn.VisibleIndex = 0;
            // 
            // RFCSolicitantegridColumn
            // 
            this.RFCSolicitantegridColumn.Caption = "RFC Solicitante";
            this.RFCSolicitantegridColumn.FieldName = "RFCSolicitante";
            this.RFCSolicitantegridColumn.Name = "RFCSolicitantegridColumn";
            this.RFCSolicitantegridColumn.OptionsColumn.AllowEdit = false;
            this.RFCSolicitantegridColumn.OptionsColumn.ReadOnly = true;
            this.RFCSolicitantegridColumn.Visible = true;
            this.RFCSolicitantegridColumn.VisibleIndex = 6;
            // 
            // RFCEmisorgridColumn
            // 
            this.RFCEmisorgridColumn.Caption = "RFC Emisor";
            this.RFCEmisorgridColumn.FieldName = "RFCEmisor";
            this.RFCEmisorgridColumn.Name = "RFCEmisorgridColumn";
            this.RFCEmisorgridColumn.OptionsColumn.AllowEdit = false;
            this.RFCEmisorgridColumn.OptionsColumn.ReadOnly = true;
            this.RFCEmisorgridColumn.Visible = true;
            this.RFCEmisorgridColumn.VisibleIndex = 7;
            // 
            // RFCReceptorgridColumn
            // 
            this.RFCReceptorgridColumn.Caption = "RFC Receptor";
            this.RFCReceptorgridColumn.FieldName = "RFCReceptor";
            this.RFCReceptorgridColumn.Name = "RFCReceptorgridColumn";
            this.RFCReceptorgridColumn.OptionsColumn.AllowEdit = false;
            this.RFCReceptorgridColumn.OptionsColumn.ReadOnly = true;
            this.RFCReceptorgridColumn.Visible = true;
            this.RFCReceptorgridColumn.VisibleIndex = 8;
            // 
            // TipoSolicitudgridColumn
            // 
            this.TipoSolicitudgridColumn.Caption = "Tipo De Solicitud";
            this.TipoSolicitudgridColumn.FieldName = "TipoSolicitud";
            this.TipoSolicitudgridColumn.Name = "TipoSolicitudgridColumn";
            this.TipoSolicitudgridColumn.Visible = true;
            this.TipoSolicitudgridColumn.VisibleIndex = 2;
            // 
            // CodigoEstatusgridColumn
            // 
            this.CodigoEstatusgridColumn.Caption = "Codigo Estatus";
            this.CodigoEstatusgridColumn.FieldName = "CodEstatus";
            this.CodigoEstatusgridColumn.Name = "CodigoEstatusgridColumn";
            this.CodigoEstatusgridColumn.OptionsColumn.AllowEdit = false;
            this.CodigoEstatusgridColumn.OptionsColumn.ReadOnly = true;
            this.CodigoEstatusgridColumn.Visible = true;
            this.CodigoEstatusgridColumn.VisibleIndex = 10;
            // 
            // MensajegridColumn
            // 
            this.MensajegridColumn.Caption = "Mensaje";
            this.MensajegridColumn.FieldName = "Mensaje";
            this.MensajegridColumn.Name = "MensajegridColumn";
            this.MensajegridColumn.OptionsColumn.AllowEdit = false;
            this.MensajegridColumn.OptionsColumn.ReadOnly = true;
            this.MensajegridColumn.Visible = true;
            this.MensajegridColumn.VisibleIndex = 11;
            // 
            // NumeroVerifgridColumn
            // 
            this.NumeroVerifgridColumn.Caption = "Numero Verificaciones";
            this.NumeroVerifgridColumn.FieldName = "NumVerificaciones";
            this.NumeroVerifgridColumn.Name = "NumeroVerifgridColumn";
            this.NumeroVerifgridColumn.OptionsColumn.AllowEdit = false;
            this.NumeroVerifgridColumn.OptionsColumn.ReadOnly = true;
            this.NumeroVerifgridColumn.Visible = true;
            this.NumeroVerifgridColumn.VisibleIndex = 13;
            // 
            // ImpClientesgridColumn
            // 
            this.ImpClientesgridColumn.Caption = "Import Clients";
            this.ImpClientesgridColumn.FieldName = "ImportClients";
            this.ImpClientesgridColumn.Name = "ImpClientesgridColumn";
            this.ImpClientesgridColumn.OptionsColumn.AllowEdit = false;
            this.ImpClientesgridColumn.OptionsColumn.ReadOnly = true;
            this.ImpClientesgridColumn.Visible = true;
            this.ImpClientesgridColumn.VisibleIndex = 14;
            // 
            // ImpProvgridColumn
            // 
            this.ImpProvgridColumn.Caption = "Import Suppliers";
            this.ImpProvgridColumn.FieldName = "ImportSuppliers";
            this.ImpProvgridColumn.Name = "ImpProvgridColumn";
            this.ImpProvgridColumn.OptionsColumn.AllowEdit = false;
            this.ImpProvgridColumn.OptionsColumn.ReadOnly = true;
            this.ImpProvgridColumn.Visible = true;
            this.ImpProvgridColumn.VisibleIndex = 15;
            // 
            // ImpProdgridColumn
            // 
            this.ImpProdgridColumn.Caption = "Import Products";
            this.ImpProdgridColumn.FieldName = "ImportProducts";
            this.ImpProdgridColumn.Name = "ImpProdgridColumn";
            this.ImpProdgridColumn.OptionsColumn.AllowEdit = false;
            this.ImpProdgridColumn.OptionsColumn.ReadOnly = true;
            this.ImpProdgridColumn.Visible = true;
            this.ImpProdgridColumn.VisibleIndex = 16;
            // 
            // ImpEmpleagridColumn
            // 
            this.ImpEmpleagridColumn.Caption = "Import Employes";
            this.ImpEmpleagridColumn.FieldName = "ImportEmployes";
            this.ImpEmpleagridColumn.Name = "ImpEmpleagridColumn";
            this.ImpEmpleagridColumn.OptionsColumn.AllowEdit = false;
            this.ImpEmpleagridColumn.OptionsColumn.ReadOnly = true;
            this.ImpEmpleagridColumn.Visible = true;
            this.ImpEmpleagridColumn.VisibleIndex = 17;
            // 
            // ImpSupProdgridColumn
            // 
            this.ImpSupProdgridColumn.Caption = "Import Suplier Product";
            this.ImpSupProdgridColumn.FieldName = "ImportSuplierProduct";
            this.ImpSupProdgridColumn.Name = "ImpSupProdgridColumn";
            this.ImpSupProdgridColumn.OptionsColumn.AllowEdit = false;
            this.ImpSupProdgridColumn.OptionsColumn.ReadOnly = true;
            this.ImpSupProdgridColumn.Visible = true;
            this.ImpSupProdgridColumn.VisibleIndex = 18;
            // 
            // ImpEmpProdgridColumn
            // 
            this.ImpEmpProdgridColumn.Caption = "Import Employes Product";
            this.ImpEmpProdgridColumn.FieldName = "ImportEmployesProduct";
            this.ImpEmpProdgridColumn.Name = "ImpEmpProdgridColumn";
            this.ImpEmpProdgridColumn.OptionsColumn.AllowEdit = false;
            this.ImpEmpProdgridColumn.OptionsColumn.ReadOnly = true;
            this.ImpEmpProdgridColumn.Visible = true;
            this.ImpEmpProdgridColumn.VisibleIndex = 19;
            // 
            // OverwritegridColumn
            // 
            this.OverwritegridColumn.Caption = "Overwrite";
            this.OverwritegridColumn.FieldName = "Overwrite";
            this.OverwritegridColumn.Name = "OverwritegridColumn";
            this.OverwritegridColumn.OptionsColumn.AllowEdit = false;
            this.OverwritegridColumn.OptionsColumn.ReadOnly = true;
            this.OverwritegridColumn.Visible = true;
            this.OverwritegridColumn.VisibleIndex = 20;
            // 
            // KeepFilesgridColumn
            // 
            this.KeepFilesgridColumn.Caption = "Keep Files";
            this.KeepFilesgridColumn.FieldName = "KeepFiles";
            this.KeepFilesgridColumn.Name = "KeepFilesgridColumn";
            this.KeepFilesgridColumn.OptionsColumn.AllowEdit = false;
            this.KeepFilesgridColumn.OptionsColumn.ReadOnly = true;
            this.KeepFilesgridColumn.Visible = true;
            this.KeepFilesgridColumn.VisibleIndex = 21;
            // 
            // NumeroCFDIgridColumn
            // 
            this.NumeroCFDIgridColumn.Caption = "Numero CFDI";
            this.NumeroCFDIgridColumn.FieldName = "NumeroCFDIs";
            this.NumeroCFDIgridColumn.Name = "NumeroCFDIgridColumn";
            this.NumeroCFDIgridColumn.OptionsColumn.AllowEdit = false;
            this.NumeroCFDIgridColumn.OptionsColumn.ReadOnly = true;
            this.NumeroCFDIgridColumn.Visible = true;
            this.NumeroCFDIgridColumn.VisibleIndex = 22;
            // 
            // PriorColagridColumn
            // 
            this.PriorColagridColumn.Caption = "Prioridad en Cola";
            this.PriorColagridColumn.FieldName = "PrioridadEnCola";
            this.PriorColagridColumn.Name = "PriorColagridColumn";
            this.PriorColagridColumn.OptionsColumn.AllowEdit = false;
            this.PriorColagridColumn.OptionsColumn.ReadOnly = true;
            this.PriorColagridColumn.Visible = true;
            this.PriorColagridColumn.VisibleIndex = 23;
            // 
            // VisualInmediatgridColumn
            // 
            this.VisualInmediatgridColumn.Caption = "Visualizar Inmediatamente";
            this.VisualInmediatgridColumn.FieldName = "VerReporte";
            this.VisualInmediatgridColumn.Name = "VisualInmediatgridColumn";
            this.VisualInmediatgridColumn.OptionsColumn.AllowEdit = false;
            this.VisualInmediatgridColumn.OptionsColumn.ReadOnly = true;
            this.VisualInmediatgridColumn.Visible = true;
            this.VisualInmediatgridColumn.VisibleIndex = 24;
            // 
            // EstatusGeneraltileViewColumn
            // 
            this.EstatusGeneraltileViewColumn.Caption = "EstatusGeneral";
            this.EstatusGeneraltileViewColumn.FieldName = "EstatusGeneral";
            this.EstatusGeneraltileViewColumn.Name = "EstatusGeneraltileViewColumn";
            this.EstatusGeneraltileViewColumn.SortMode = DevExpress.XtraGrid.ColumnSortMode.Value;
            this.EstatusGeneraltileViewColumn.Visible = true;
            this.EstatusGeneraltileViewColumn.VisibleIndex = 25;
            // 
            // tileViewColumn1
            // 
            this.tileViewColumn1.Name = "tileViewColumn1";
            this.tileViewColumn1.Visible = true;
            this.tileViewColumn1.VisibleIndex = 27;
            // 
            // EmpresaListcomboBoxEdit
            // 
            this.EmpresaListcomboBoxEdit.Location = new System.Drawing.Point(3, 0);
            this.EmpresaListcomboBoxEdit.MenuManager = this.RibbonControl;
            this.EmpresaListcomboBoxEdit.Name = "EmpresaListcomboBoxEdit";
            this.EmpresaListcomboBoxEdit.Properties.AllowFocused = false;
            this.EmpresaListcomboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.EmpresaListcomboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor;
            this.EmpresaListcomboBoxEdit.Size = new System.Drawing.Size(305, 20);
            this.EmpresaListcomboBoxEdit.TabIndex = 5;
            this.EmpresaListcomboBoxEdit.SelectedIndexChanged += new System.EventHandler(this.EmpresaListcomboBoxEdit_SelectedIndexChanged);
            // 
            // AgenciaslookUpEdit
            // 
            this.AgenciaslookUpEdit.Location = new System.Drawing.Point(3, 26);
            this.AgenciaslookUpEdit.MenuManager = this.RibbonControl;
            this.AgenciaslookUpEdit.Name = "AgenciaslookUpEdit";
            this.AgenciaslookUpEdit.Properties.AllowFocused = false;
            this.AgenciaslookUpEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.AgenciaslookUpEdit.Size = new System.Drawing.Size(305, 20);
            this.AgenciaslookUpEdit.TabIndex = 6;
            this.AgenciaslookUpEdit.TextChanged += new System.EventHandler(this.AgenciaslookUpEdit_TextChanged);
            // 
            // xANC650010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(811, 599);
            this.DescripcionFormulario = "Pantalla que permite ver un reporte con el historial de las solicitudes y descargas realizadas al WS del SAT";
            this.FechaCreacionFormulario = new System.DateTime(2018, 12, 5, 0, 0, 0, 0);
            this.FechaModificacionFormulario = new System.DateTime(2019, 5, 22, 16, 22, 8, 0);
            this.KeyPreview = true;
            this.Name = "xANC650010";
            this.ProgramadorAutor = "Ing. Juan Pérez";
            this.ProgramadorUltimaModificación = "Ing. Carlos Ruiz";
            this.Text = "Historial de Solicitudes";
            this.Activated += new System.EventHandler(this.xANC380010_Activated);
            this.Load += new System.EventHandler(this.xANC380010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            this.ClientPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudesgridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tileView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EmpresaListcomboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AgenciaslookUpEdit.Properties)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraBars.BarButtonItem ActualizarbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem DetallesbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem CorreobarButtonItem;
        private DevExpress.XtraBars.BarButtonItem CentralizadabarButtonItem;
        private DevExpress.XtraBars.BarButtonItem RecuperarbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup3;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup2;
        private DevExpress.XtraBars.BarButtonItem ExcelbarButtonItem;
        private DevExpress.XtraEditors.LabelControl RFClabelControl;
        private DevExpress.XtraGrid.GridControl SolicitudesgridControl;
        private DevExpress.XtraGrid.Views.Tile.TileView tileView1;
        private DevExpress.XtraGrid.Columns.TileViewColumn IdgridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn FechaSolicitudgridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn FechaInicialgridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn FechaFinalgridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn RFCSolicitantegridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn RFCEmisorgridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn RFCReceptorgridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn TipoSolicitudgridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn IdSolicitudgridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn CodigoEstatusgridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn MensajegridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn EstatusAuditanetgridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn NumeroVerifgridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn ImpClientesgridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn ImpProvgridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn ImpProdgridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn ImpEmpleagridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn ImpSupProdgridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn ImpEmpProdgridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn OverwritegridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn KeepFilesgridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn NumeroCFDIgridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn PriorColagridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn VisualInmediatgridColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn EstatusGeneraltileViewColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn TipoComprobanteSolicitudtileViewColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn ColorStatustileViewColumn;
        private DevExpress.XtraGrid.Columns.TileViewColumn tileViewColumn1;
        private DevExpress.XtraEditors.ComboBoxEdit EmpresaListcomboBoxEdit;
        private DevExpress.XtraEditors.LookUpEdit AgenciaslookUpEdit;
    }
}
