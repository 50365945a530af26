namespace AuditaNET.Forms.Paper
{
    partial class xANP100013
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

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANP100013));
            this.splashScreenManager1 = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), true, true);
            this.FHAINIDateEdit = new DevExpress.XtraEditors.DateEdit();
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.labelControl2 = new DevExpress.XtraEditors.LabelControl();
            this.FHAFINDateEdit = new DevExpress.XtraEditors.DateEdit();
            this.FechasgroupControl = new DevExpress.XtraEditors.GroupControl();
            this.ActivarFechascheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.groupControl2 = new DevExpress.XtraEditors.GroupControl();
            this.RFCTextEdit = new DevExpress.XtraEditors.TextEdit();
            this.labelControl3 = new DevExpress.XtraEditors.LabelControl();
            this.UUIDsgroupControl = new DevExpress.XtraEditors.GroupControl();
            this.TipoUUIDradioGroup = new DevExpress.XtraEditors.RadioGroup();
            this.VaciarUUIDsimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.RemoverUUIDsimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.UUIDsgridControl = new DevExpress.XtraGrid.GridControl();
            this.UUIDsgridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.UUID = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Eliminar = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit2 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.repositoryItemCheckEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.AgregarUUIDsimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.ActivarUUIDcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.UUIDTextEdit = new DevExpress.XtraEditors.TextEdit();
            this.labelControl4 = new DevExpress.XtraEditors.LabelControl();
            this.NumREgsgroupControl = new DevExpress.XtraEditors.GroupControl();
            this.TipoNumRefradioGroup = new DevExpress.XtraEditors.RadioGroup();
            this.simpleButtonVaciarNumReg = new DevExpress.XtraEditors.SimpleButton();
            this.NumReggridControl = new DevExpress.XtraGrid.GridControl();
            this.NumRefgridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.NumRegSAP = new DevExpress.XtraGrid.Columns.GridColumn();
            this.EliminarNumRef = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit3 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.REmoverNumRefsimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.AgregarNumRefsimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.ActivarNumRefcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.NUMREFTextEdit = new DevExpress.XtraEditors.TextEdit();
            this.labelControl5 = new DevExpress.XtraEditors.LabelControl();
            this.groupControl5 = new DevExpress.XtraEditors.GroupControl();
            this.labelControl6 = new DevExpress.XtraEditors.LabelControl();
            this.TipoComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.GenerarReportebarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.CancelarReportebarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.LargeImageCollection = new DevExpress.Utils.ImageCollection(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FHAINIDateEdit.Properties.VistaTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FHAINIDateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FHAFINDateEdit.Properties.VistaTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FHAFINDateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FechasgroupControl)).BeginInit();
            this.FechasgroupControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ActivarFechascheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl2)).BeginInit();
            this.groupControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.RFCTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.UUIDsgroupControl)).BeginInit();
            this.UUIDsgroupControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.TipoUUIDradioGroup.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.UUIDsgridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.UUIDsgridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ActivarUUIDcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.UUIDTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.NumREgsgroupControl)).BeginInit();
            this.NumREgsgroupControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.TipoNumRefradioGroup.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.NumReggridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.NumRefgridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ActivarNumRefcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.NUMREFTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl5)).BeginInit();
            this.groupControl5.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.TipoComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.GenerarReportebarButtonItem,
            this.CancelarReportebarButtonItem});
            this.RibbonControl.LargeImages = this.LargeImageCollection;
            this.RibbonControl.MaxItemId = 13;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.Size = new System.Drawing.Size(1034, 131);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.groupControl5);
            this.ClientPanel.Controls.Add(this.NumREgsgroupControl);
            this.ClientPanel.Controls.Add(this.UUIDsgroupControl);
            this.ClientPanel.Controls.Add(this.groupControl2);
            this.ClientPanel.Controls.Add(this.FechasgroupControl);
            this.ClientPanel.Location = new System.Drawing.Point(0, 131);
            this.ClientPanel.Size = new System.Drawing.Size(1034, 532);
            // 
            // GeneralSmallImageCollection
            // 
            this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            this.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(5, "mas.png");
            // 
            // FHAINIDateEdit
            // 
            this.FHAINIDateEdit.EditValue = null;
            this.FHAINIDateEdit.Location = new System.Drawing.Point(114, 30);
            this.FHAINIDateEdit.MenuManager = this.RibbonControl;
            this.FHAINIDateEdit.Name = "FHAINIDateEdit";
            this.FHAINIDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FHAINIDateEdit.Properties.VistaTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.FHAINIDateEdit.Size = new System.Drawing.Size(287, 20);
            this.FHAINIDateEdit.TabIndex = 1;
            // 
            // labelControl1
            // 
            this.labelControl1.Location = new System.Drawing.Point(12, 33);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(63, 13);
            this.labelControl1.TabIndex = 1;
            this.labelControl1.Text = "Fecha Inicial:";
            // 
            // labelControl2
            // 
            this.labelControl2.Location = new System.Drawing.Point(496, 33);
            this.labelControl2.Name = "labelControl2";
            this.labelControl2.Size = new System.Drawing.Size(50, 13);
            this.labelControl2.TabIndex = 2;
            this.labelControl2.Text = "Fecha Fin:";
            // 
            // FHAFINDateEdit
            // 
            this.FHAFINDateEdit.EditValue = null;
            this.FHAFINDateEdit.Location = new System.Drawing.Point(601, 30);
            this.FHAFINDateEdit.MenuManager = this.RibbonControl;
            this.FHAFINDateEdit.Name = "FHAFINDateEdit";
            this.FHAFINDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FHAFINDateEdit.Properties.VistaTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.FHAFINDateEdit.Size = new System.Drawing.Size(287, 20);
            this.FHAFINDateEdit.TabIndex = 2;
            // 
            // FechasgroupControl
            // 
            this.FechasgroupControl.Controls.Add(this.ActivarFechascheckEdit);
            this.FechasgroupControl.Controls.Add(this.labelControl1);
            this.FechasgroupControl.Controls.Add(this.FHAFINDateEdit);
            this.FechasgroupControl.Controls.Add(this.FHAINIDateEdit);
            this.FechasgroupControl.Controls.Add(this.labelControl2);
            this.FechasgroupControl.Location = new System.Drawing.Point(12, 459);
            this.FechasgroupControl.Name = "FechasgroupControl";
            this.FechasgroupControl.Size = new System.Drawing.Size(1009, 63);
            this.FechasgroupControl.TabIndex = 4;
            this.FechasgroupControl.Text = "Busqueda por Fechas";
            // 
            // ActivarFechascheckEdit
            // 
            this.ActivarFechascheckEdit.Location = new System.Drawing.Point(896, 30);
            this.ActivarFechascheckEdit.MenuManager = this.RibbonControl;
            this.ActivarFechascheckEdit.Name = "ActivarFechascheckEdit";
            this.ActivarFechascheckEdit.Properties.Caption = "Activar";
            this.ActivarFechascheckEdit.Size = new System.Drawing.Size(60, 19);
            this.ActivarFechascheckEdit.TabIndex = 3;
            this.ActivarFechascheckEdit.CheckedChanged += new System.EventHandler(this.ActivarFechascheckEdit_CheckedChanged);
            // 
            // groupControl2
            // 
            this.groupControl2.Controls.Add(this.RFCTextEdit);
            this.groupControl2.Controls.Add(this.labelControl3);
            this.groupControl2.Location = new System.Drawing.Point(12, 6);
            this.groupControl2.Name = "groupControl2";
            this.groupControl2.Size = new System.Drawing.Size(500, 66);
            this.groupControl2.TabIndex = 0;
            this.groupControl2.Text = "RFC Compania";
            // 
            // RFCTextEdit
            // 
            this.RFCTextEdit.Location = new System.Drawing.Point(114, 30);
            this.RFCTextEdit.MenuManager = this.RibbonControl;
            this.RFCTextEdit.Name = "RFCTextEdit";
            this.RFCTextEdit.Properties.Appearance.BackColor = System.Drawing.Color.White;
            this.RFCTextEdit.Properties.Appearance.Options.UseBackColor = true;
            this.RFCTextEdit.Properties.ReadOnly = true;
            this.RFCTextEdit.Size = new System.Drawing.Size(287, 20);
            this.RFCTextEdit.TabIndex = 1;
            // 
            // labelControl3
            // 
            this.labelControl3.Location = new System.Drawing.Point(12, 33);
            this.labelControl3.Name = "labelControl3";
            this.labelControl3.Size = new System.Drawing.Size(24, 13);
            this.labelControl3.TabIndex = 0;
            this.labelControl3.Text = "RFC:";
            // 
            // UUIDsgroupControl
            // 
            this.UUIDsgroupControl.Controls.Add(this.TipoUUIDradioGroup);
            this.UUIDsgroupControl.Controls.Add(this.VaciarUUIDsimpleButton);
            this.UUIDsgroupControl.Controls.Add(this.RemoverUUIDsimpleButton);
            this.UUIDsgroupControl.Controls.Add(this.UUIDsgridControl);
            this.UUIDsgroupControl.Controls.Add(this.AgregarUUIDsimpleButton);
            this.UUIDsgroupControl.Controls.Add(this.ActivarUUIDcheckEdit);
            this.UUIDsgroupControl.Controls.Add(this.UUIDTextEdit);
            this.UUIDsgroupControl.Controls.Add(this.labelControl4);
            this.UUIDsgroupControl.Location = new System.Drawing.Point(521, 78);
            this.UUIDsgroupControl.Name = "UUIDsgroupControl";
            this.UUIDsgroupControl.Size = new System.Drawing.Size(500, 375);
            this.UUIDsgroupControl.TabIndex = 3;
            this.UUIDsgroupControl.Text = "Busqueda por UUID";
            // 
            // TipoUUIDradioGroup
            // 
            this.TipoUUIDradioGroup.Location = new System.Drawing.Point(409, 129);
            this.TipoUUIDradioGroup.MenuManager = this.RibbonControl;
            this.TipoUUIDradioGroup.Name = "TipoUUIDradioGroup";
            this.TipoUUIDradioGroup.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.TipoUUIDradioGroup.Properties.Appearance.Options.UseBackColor = true;
            this.TipoUUIDradioGroup.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Factura"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(true, "Compl. Pago")});
            this.TipoUUIDradioGroup.Size = new System.Drawing.Size(88, 63);
            this.TipoUUIDradioGroup.TabIndex = 13;
            // 
            // VaciarUUIDsimpleButton
            // 
            this.VaciarUUIDsimpleButton.Location = new System.Drawing.Point(413, 347);
            this.VaciarUUIDsimpleButton.Name = "VaciarUUIDsimpleButton";
            this.VaciarUUIDsimpleButton.Size = new System.Drawing.Size(67, 23);
            this.VaciarUUIDsimpleButton.TabIndex = 12;
            this.VaciarUUIDsimpleButton.Text = "Vaciar";
            this.VaciarUUIDsimpleButton.Click += new System.EventHandler(this.VaciarUUIDsimpleButton_Click);
            // 
            // RemoverUUIDsimpleButton
            // 
            this.RemoverUUIDsimpleButton.Image = global::AuditaNET.Properties.Resources.Symbol_Delete_12x12;
            this.RemoverUUIDsimpleButton.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter;
            this.RemoverUUIDsimpleButton.Location = new System.Drawing.Point(412, 91);
            this.RemoverUUIDsimpleButton.Name = "RemoverUUIDsimpleButton";
            this.RemoverUUIDsimpleButton.Size = new System.Drawing.Size(29, 29);
            this.RemoverUUIDsimpleButton.TabIndex = 11;
            this.RemoverUUIDsimpleButton.ToolTip = "Boton para Renover un UUID de la lista";
            this.RemoverUUIDsimpleButton.Click += new System.EventHandler(this.RemoverUUIDsimpleButton_Click);
            // 
            // UUIDsgridControl
            // 
            this.UUIDsgridControl.Location = new System.Drawing.Point(6, 56);
            this.UUIDsgridControl.MainView = this.UUIDsgridView;
            this.UUIDsgridControl.MenuManager = this.RibbonControl;
            this.UUIDsgridControl.Name = "UUIDsgridControl";
            this.UUIDsgridControl.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemCheckEdit1,
            this.repositoryItemCheckEdit2});
            this.UUIDsgridControl.Size = new System.Drawing.Size(400, 314);
            this.UUIDsgridControl.TabIndex = 10;
            this.UUIDsgridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.UUIDsgridView});
            this.UUIDsgridControl.ProcessGridKey += new System.Windows.Forms.KeyEventHandler(this.UUIDsgridControl_ProcessGridKey);
            // 
            // UUIDsgridView
            // 
            this.UUIDsgridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.UUID,
            this.Eliminar});
            this.UUIDsgridView.GridControl = this.UUIDsgridControl;
            this.UUIDsgridView.Name = "UUIDsgridView";
            this.UUIDsgridView.OptionsView.NewItemRowPosition = DevExpress.XtraGrid.Views.Grid.NewItemRowPosition.Top;
            this.UUIDsgridView.OptionsView.ShowGroupPanel = false;
            // 
            // UUID
            // 
            this.UUID.Caption = "UUID";
            this.UUID.FieldName = "UUID";
            this.UUID.Name = "UUID";
            this.UUID.Visible = true;
            this.UUID.VisibleIndex = 0;
            this.UUID.Width = 297;
            // 
            // Eliminar
            // 
            this.Eliminar.Caption = "Eliminar";
            this.Eliminar.ColumnEdit = this.repositoryItemCheckEdit2;
            this.Eliminar.FieldName = "Eliminar";
            this.Eliminar.Name = "Eliminar";
            this.Eliminar.Visible = true;
            this.Eliminar.VisibleIndex = 1;
            // 
            // repositoryItemCheckEdit2
            // 
            this.repositoryItemCheckEdit2.AutoHeight = false;
            this.repositoryItemCheckEdit2.Name = "repositoryItemCheckEdit2";
            this.repositoryItemCheckEdit2.CheckedChanged += new System.EventHandler(this.repositoryItemCheckEdit2_CheckedChanged);
            // 
            // repositoryItemCheckEdit1
            // 
            this.repositoryItemCheckEdit1.AutoHeight = false;
            this.repositoryItemCheckEdit1.Name = "repositoryItemCheckEdit1";
            // 
            // AgregarUUIDsimpleButton
            // 
            this.AgregarUUIDsimpleButton.Image = global::AuditaNET.Properties.Resources.mas1;
            this.AgregarUUIDsimpleButton.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter;
            this.AgregarUUIDsimpleButton.Location = new System.Drawing.Point(411, 56);
            this.AgregarUUIDsimpleButton.Name = "AgregarUUIDsimpleButton";
            this.AgregarUUIDsimpleButton.Size = new System.Drawing.Size(30, 29);
            this.AgregarUUIDsimpleButton.TabIndex = 10;
            this.AgregarUUIDsimpleButton.ToolTip = "Botón agregar nuevo UUID ala lista";
            this.AgregarUUIDsimpleButton.Click += new System.EventHandler(this.AgregarUUIDsimpleButton_Click);
            // 
            // ActivarUUIDcheckEdit
            // 
            this.ActivarUUIDcheckEdit.Location = new System.Drawing.Point(409, 26);
            this.ActivarUUIDcheckEdit.MenuManager = this.RibbonControl;
            this.ActivarUUIDcheckEdit.Name = "ActivarUUIDcheckEdit";
            this.ActivarUUIDcheckEdit.Properties.Caption = "Activar";
            this.ActivarUUIDcheckEdit.Size = new System.Drawing.Size(62, 19);
            this.ActivarUUIDcheckEdit.TabIndex = 4;
            this.ActivarUUIDcheckEdit.CheckedChanged += new System.EventHandler(this.ActivarUUIDcheckEdit_CheckedChanged);
            // 
            // UUIDTextEdit
            // 
            this.UUIDTextEdit.Location = new System.Drawing.Point(114, 30);
            this.UUIDTextEdit.MenuManager = this.RibbonControl;
            this.UUIDTextEdit.Name = "UUIDTextEdit";
            this.UUIDTextEdit.Size = new System.Drawing.Size(287, 20);
            this.UUIDTextEdit.TabIndex = 3;
            this.UUIDTextEdit.ToolTip = "Despues de cada UUID se agrega una ( , )";
            // 
            // labelControl4
            // 
            this.labelControl4.Location = new System.Drawing.Point(12, 33);
            this.labelControl4.Name = "labelControl4";
            this.labelControl4.Size = new System.Drawing.Size(29, 13);
            this.labelControl4.TabIndex = 0;
            this.labelControl4.Text = "UUID:";
            // 
            // NumREgsgroupControl
            // 
            this.NumREgsgroupControl.Controls.Add(this.TipoNumRefradioGroup);
            this.NumREgsgroupControl.Controls.Add(this.simpleButtonVaciarNumReg);
            this.NumREgsgroupControl.Controls.Add(this.NumReggridControl);
            this.NumREgsgroupControl.Controls.Add(this.REmoverNumRefsimpleButton);
            this.NumREgsgroupControl.Controls.Add(this.AgregarNumRefsimpleButton);
            this.NumREgsgroupControl.Controls.Add(this.ActivarNumRefcheckEdit);
            this.NumREgsgroupControl.Controls.Add(this.NUMREFTextEdit);
            this.NumREgsgroupControl.Controls.Add(this.labelControl5);
            this.NumREgsgroupControl.Location = new System.Drawing.Point(12, 78);
            this.NumREgsgroupControl.Name = "NumREgsgroupControl";
            this.NumREgsgroupControl.Size = new System.Drawing.Size(500, 375);
            this.NumREgsgroupControl.TabIndex = 2;
            this.NumREgsgroupControl.Text = "Busqueda por Numero de Referencia SAP";
            // 
            // TipoNumRefradioGroup
            // 
            this.TipoNumRefradioGroup.Location = new System.Drawing.Point(408, 135);
            this.TipoNumRefradioGroup.MenuManager = this.RibbonControl;
            this.TipoNumRefradioGroup.Name = "TipoNumRefradioGroup";
            this.TipoNumRefradioGroup.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.TipoNumRefradioGroup.Properties.Appearance.Options.UseBackColor = true;
            this.TipoNumRefradioGroup.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Factura"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(true, "Compl. Pago")});
            this.TipoNumRefradioGroup.Size = new System.Drawing.Size(88, 63);
            this.TipoNumRefradioGroup.TabIndex = 14;
            // 
            // simpleButtonVaciarNumReg
            // 
            this.simpleButtonVaciarNumReg.Location = new System.Drawing.Point(409, 347);
            this.simpleButtonVaciarNumReg.Name = "simpleButtonVaciarNumReg";
            this.simpleButtonVaciarNumReg.Size = new System.Drawing.Size(67, 23);
            this.simpleButtonVaciarNumReg.TabIndex = 11;
            this.simpleButtonVaciarNumReg.Text = "Vaciar";
            this.simpleButtonVaciarNumReg.Click += new System.EventHandler(this.simpleButtonVaciarNumReg_Click);
            // 
            // NumReggridControl
            // 
            this.NumReggridControl.Location = new System.Drawing.Point(5, 56);
            this.NumReggridControl.MainView = this.NumRefgridView;
            this.NumReggridControl.MenuManager = this.RibbonControl;
            this.NumReggridControl.Name = "NumReggridControl";
            this.NumReggridControl.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemCheckEdit3});
            this.NumReggridControl.Size = new System.Drawing.Size(400, 314);
            this.NumReggridControl.TabIndex = 10;
            this.NumReggridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.NumRefgridView});
            this.NumReggridControl.ProcessGridKey += new System.Windows.Forms.KeyEventHandler(this.NumRefsgridControl_ProcessGridKey);
            // 
            // NumRefgridView
            // 
            this.NumRefgridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.NumRegSAP,
            this.EliminarNumRef});
            this.NumRefgridView.GridControl = this.NumReggridControl;
            this.NumRefgridView.Name = "NumRefgridView";
            this.NumRefgridView.OptionsView.NewItemRowPosition = DevExpress.XtraGrid.Views.Grid.NewItemRowPosition.Top;
            this.NumRefgridView.OptionsView.ShowGroupPanel = false;
            // 
            // NumRegSAP
            // 
            this.NumRegSAP.Caption = "Numero Registro SAP";
            this.NumRegSAP.FieldName = "NumRegSAP";
            this.NumRegSAP.Name = "NumRegSAP";
            this.NumRegSAP.Visible = true;
            this.NumRegSAP.VisibleIndex = 0;
            this.NumRegSAP.Width = 297;
            // 
            // EliminarNumRef
            // 
            this.EliminarNumRef.Caption = "Eliminar";
            this.EliminarNumRef.ColumnEdit = this.repositoryItemCheckEdit3;
            this.EliminarNumRef.FieldName = "Eliminar";
            this.EliminarNumRef.Name = "EliminarNumRef";
            this.EliminarNumRef.Visible = true;
            this.EliminarNumRef.VisibleIndex = 1;
            // 
            // repositoryItemCheckEdit3
            // 
            this.repositoryItemCheckEdit3.AutoHeight = false;
            this.repositoryItemCheckEdit3.Name = "repositoryItemCheckEdit3";
            // 
            // REmoverNumRefsimpleButton
            // 
            this.REmoverNumRefsimpleButton.Image = global::AuditaNET.Properties.Resources.Symbol_Delete_12x12;
            this.REmoverNumRefsimpleButton.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter;
            this.REmoverNumRefsimpleButton.Location = new System.Drawing.Point(410, 100);
            this.REmoverNumRefsimpleButton.Name = "REmoverNumRefsimpleButton";
            this.REmoverNumRefsimpleButton.Size = new System.Drawing.Size(29, 29);
            this.REmoverNumRefsimpleButton.TabIndex = 9;
            this.REmoverNumRefsimpleButton.ToolTip = "Boton para Renover un numero de registro de la lista";
            this.REmoverNumRefsimpleButton.Click += new System.EventHandler(this.REmoverNumRefsimpleButton_Click);
            // 
            // AgregarNumRefsimpleButton
            // 
            this.AgregarNumRefsimpleButton.Image = global::AuditaNET.Properties.Resources.mas1;
            this.AgregarNumRefsimpleButton.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter;
            this.AgregarNumRefsimpleButton.Location = new System.Drawing.Point(409, 65);
            this.AgregarNumRefsimpleButton.Name = "AgregarNumRefsimpleButton";
            this.AgregarNumRefsimpleButton.Size = new System.Drawing.Size(30, 29);
            this.AgregarNumRefsimpleButton.TabIndex = 7;
            this.AgregarNumRefsimpleButton.ToolTip = "Botón agregar nuevo Numero de registro ala lista";
            this.AgregarNumRefsimpleButton.Click += new System.EventHandler(this.AgregarNumRefsimpleButton_Click);
            // 
            // ActivarNumRefcheckEdit
            // 
            this.ActivarNumRefcheckEdit.Location = new System.Drawing.Point(407, 32);
            this.ActivarNumRefcheckEdit.MenuManager = this.RibbonControl;
            this.ActivarNumRefcheckEdit.Name = "ActivarNumRefcheckEdit";
            this.ActivarNumRefcheckEdit.Properties.Caption = "Activar";
            this.ActivarNumRefcheckEdit.Size = new System.Drawing.Size(64, 19);
            this.ActivarNumRefcheckEdit.TabIndex = 5;
            this.ActivarNumRefcheckEdit.CheckedChanged += new System.EventHandler(this.ActivarNumRefcheckEdit_CheckedChanged);
            // 
            // NUMREFTextEdit
            // 
            this.NUMREFTextEdit.Location = new System.Drawing.Point(114, 32);
            this.NUMREFTextEdit.MenuManager = this.RibbonControl;
            this.NUMREFTextEdit.Name = "NUMREFTextEdit";
            this.NUMREFTextEdit.Size = new System.Drawing.Size(287, 20);
            this.NUMREFTextEdit.TabIndex = 4;
            this.NUMREFTextEdit.ToolTip = "Despues de cada Numero de Registro SAP se agrega una ( , )";
            // 
            // labelControl5
            // 
            this.labelControl5.Location = new System.Drawing.Point(12, 35);
            this.labelControl5.Name = "labelControl5";
            this.labelControl5.Size = new System.Drawing.Size(90, 13);
            this.labelControl5.TabIndex = 0;
            this.labelControl5.Text = "Num Registro SAP:";
            // 
            // groupControl5
            // 
            this.groupControl5.Controls.Add(this.labelControl6);
            this.groupControl5.Controls.Add(this.TipoComboBoxEdit);
            this.groupControl5.Location = new System.Drawing.Point(521, 6);
            this.groupControl5.Name = "groupControl5";
            this.groupControl5.Size = new System.Drawing.Size(497, 67);
            this.groupControl5.TabIndex = 1;
            this.groupControl5.Text = "Tipo de Reportes";
            // 
            // labelControl6
            // 
            this.labelControl6.Location = new System.Drawing.Point(9, 38);
            this.labelControl6.Name = "labelControl6";
            this.labelControl6.Size = new System.Drawing.Size(66, 13);
            this.labelControl6.TabIndex = 1;
            this.labelControl6.Text = "Tipo Reporte:";
            // 
            // TipoComboBoxEdit
            // 
            this.TipoComboBoxEdit.Location = new System.Drawing.Point(114, 35);
            this.TipoComboBoxEdit.MenuManager = this.RibbonControl;
            this.TipoComboBoxEdit.Name = "TipoComboBoxEdit";
            this.TipoComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.TipoComboBoxEdit.Properties.Items.AddRange(new object[] {
            "Todos",
            "Clientes",
            "Proveedores",
            "ZR Reports"});
            this.TipoComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor;
            this.TipoComboBoxEdit.Size = new System.Drawing.Size(287, 20);
            this.TipoComboBoxEdit.TabIndex = 1;
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Herramientas";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.GenerarReportebarButtonItem);
            this.ribbonPageGroup1.ItemLinks.Add(this.CancelarReportebarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Reportes";
            // 
            // GenerarReportebarButtonItem
            // 
            this.GenerarReportebarButtonItem.Caption = "Generar Reporte";
            this.GenerarReportebarButtonItem.Id = 11;
            this.GenerarReportebarButtonItem.LargeImageIndex = 0;
            this.GenerarReportebarButtonItem.Name = "GenerarReportebarButtonItem";
            this.GenerarReportebarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.GenerarReportebarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.GenerarReportebarButtonItem_ItemClick);
            // 
            // CancelarReportebarButtonItem
            // 
            this.CancelarReportebarButtonItem.Caption = "Cancelar Reporte";
            this.CancelarReportebarButtonItem.Id = 12;
            this.CancelarReportebarButtonItem.LargeImageIndex = 3;
            this.CancelarReportebarButtonItem.Name = "CancelarReportebarButtonItem";
            this.CancelarReportebarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.CancelarReportebarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.CancelarReportebarButtonItem_ItemClick);
            // 
            // LargeImageCollection
            // 
            this.LargeImageCollection.ImageSize = new System.Drawing.Size(32, 32);
            this.LargeImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("LargeImageCollection.ImageStream")));
            this.LargeImageCollection.Images.SetKeyName(0, "Reports-icon.png");
            this.LargeImageCollection.Images.SetKeyName(1, "excel.png");
            this.LargeImageCollection.Images.SetKeyName(2, "PDF.png");
            this.LargeImageCollection.Images.SetKeyName(3, "Cancelar.png");
            // 
            // xANP100013
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1034, 694);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "xANP100013";
            this.Text = "Filtros Reporte";
            this.Load += new System.EventHandler(this.xANP100013_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FHAINIDateEdit.Properties.VistaTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FHAINIDateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FHAFINDateEdit.Properties.VistaTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FHAFINDateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FechasgroupControl)).EndInit();
            this.FechasgroupControl.ResumeLayout(false);
            this.FechasgroupControl.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ActivarFechascheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl2)).EndInit();
            this.groupControl2.ResumeLayout(false);
            this.groupControl2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.RFCTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.UUIDsgroupControl)).EndInit();
            this.UUIDsgroupControl.ResumeLayout(false);
            this.UUIDsgroupControl.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.TipoUUIDradioGroup.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.UUIDsgridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.UUIDsgridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ActivarUUIDcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.UUIDTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.NumREgsgroupControl)).EndInit();
            this.NumREgsgroupControl.ResumeLayout(false);
            this.NumREgsgroupControl.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.TipoNumRefradioGroup.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.NumReggridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.NumRefgridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ActivarNumRefcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.NUMREFTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl5)).EndInit();
            this.groupControl5.ResumeLayout(false);
            this.groupControl5.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.TipoComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).EndInit();
            this.ResumeLayout(false);

        }

        private DevExpress.XtraEditors.DateEdit FHAFINDateEdit;
        private DevExpress.XtraEditors.LabelControl labelControl2;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        private DevExpress.XtraEditors.DateEdit FHAINIDateEdit;
        private DevExpress.XtraEditors.GroupControl NumREgsgroupControl;
        private DevExpress.XtraEditors.TextEdit NUMREFTextEdit;
        private DevExpress.XtraEditors.LabelControl labelControl5;
        private DevExpress.XtraEditors.GroupControl UUIDsgroupControl;
        private DevExpress.XtraEditors.TextEdit UUIDTextEdit;
        private DevExpress.XtraEditors.LabelControl labelControl4;
        private DevExpress.XtraEditors.GroupControl groupControl2;
        private DevExpress.XtraEditors.LabelControl labelControl3;
        private DevExpress.XtraEditors.GroupControl FechasgroupControl;
        private DevExpress.XtraEditors.GroupControl groupControl5;
        private DevExpress.XtraEditors.LabelControl labelControl6;
        private DevExpress.XtraEditors.ComboBoxEdit TipoComboBoxEdit;
        private DevExpress.XtraEditors.TextEdit RFCTextEdit;
        private DevExpress.XtraBars.BarButtonItem GenerarReportebarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        internal DevExpress.Utils.ImageCollection LargeImageCollection;
        private DevExpress.XtraEditors.CheckEdit ActivarNumRefcheckEdit;
        private DevExpress.XtraEditors.CheckEdit ActivarUUIDcheckEdit;
        private DevExpress.XtraEditors.CheckEdit ActivarFechascheckEdit;
        private DevExpress.XtraEditors.SimpleButton AgregarNumRefsimpleButton;
        private DevExpress.XtraEditors.SimpleButton REmoverNumRefsimpleButton;
        private DevExpress.XtraGrid.GridControl UUIDsgridControl;
        private DevExpress.XtraGrid.Columns.GridColumn UUID;
        private DevExpress.XtraEditors.SimpleButton RemoverUUIDsimpleButton;
        private DevExpress.XtraEditors.SimpleButton AgregarUUIDsimpleButton;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit1;
        private DevExpress.XtraGrid.Views.Grid.GridView UUIDsgridView;
        private DevExpress.XtraGrid.Columns.GridColumn Eliminar;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit2;
        private DevExpress.XtraBars.BarButtonItem CancelarReportebarButtonItem;
        private DevExpress.XtraGrid.GridControl NumReggridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView NumRefgridView;
        private DevExpress.XtraGrid.Columns.GridColumn NumRegSAP;
        private DevExpress.XtraGrid.Columns.GridColumn EliminarNumRef;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit3;
        private DevExpress.XtraEditors.SimpleButton simpleButtonVaciarNumReg;
        private DevExpress.XtraEditors.SimpleButton VaciarUUIDsimpleButton;
        private DevExpress.XtraEditors.RadioGroup TipoUUIDradioGroup;
        private DevExpress.XtraEditors.RadioGroup TipoNumRefradioGroup;
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
    }
}
