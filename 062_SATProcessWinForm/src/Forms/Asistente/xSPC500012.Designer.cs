namespace SATProcessWinForm.Forms.Asistente
{
    partial class xSPC500012
    {
        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            DevExpress.XtraGrid.GridLevelNode gridLevelNode1 = new DevExpress.XtraGrid.GridLevelNode();
            this.InstallationWizardControl = new DevExpress.XtraWizard.WizardControl();
            this.WelcomeWizardPage = new DevExpress.XtraWizard.WelcomeWizardPage();
            this.WizardPageBasicConfiguration = new DevExpress.XtraWizard.WizardPage();
            this.WizardPageCompletion = new DevExpress.XtraWizard.CompletionWizardPage();
            this.WizardPageProjects = new DevExpress.XtraWizard.WizardPage();
            this.WizardPageAutomaticTasks = new DevExpress.XtraWizard.WizardPage();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.InstallationPathButtonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.Root = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.ServiceTypeComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.WindowsUserComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.PortSpinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem5 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem6 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlGroup2 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControl4 = new DevExpress.XtraLayout.LayoutControl();
            this.ProjectsGridControl = new DevExpress.XtraGrid.GridControl();
            this.ProjectsGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.ProjectIdGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ProjectNameGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.AddProjectSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.RemoveProjectSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.layoutControlGroup6 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem27 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem28 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem29 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControl3 = new DevExpress.XtraLayout.LayoutControl();
            this.CanceledCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.CuadresCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.MonthlyClosingsCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.layoutControlGroup5 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlGroup7 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlGroup11 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem14 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlGroup12 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem15 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlGroup13 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem16 = new DevExpress.XtraLayout.LayoutControlItem();
            this.PermissionSourceComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.emptySpaceItem3 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.emptySpaceItem4 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.emptySpaceItem5 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.CuadresDateEdit = new DevExpress.XtraEditors.TimeEdit();
            this.CanceledDateEdit = new DevExpress.XtraEditors.TimeEdit();
            this.layoutControlItem23 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem1 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlItem22 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem2 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlItem20 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem7 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.StartServiceCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.MinetraUserLookUpEdit = new DevExpress.XtraEditors.LookUpEdit();
            this.RutaInstalacionXtraFolderBrowserDialog = new DevExpress.XtraEditors.XtraFolderBrowserDialog(this.components);
            this.DayVerificationOfMonthlyClosingsSpinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.WizardPageDocumentsType = new DevExpress.XtraWizard.WizardPage();
            this.DocumentsTypesGridControl = new DevExpress.XtraGrid.GridControl();
            this.DocumentsTypesGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.gridColumn2 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.StatusRepositoryItemCheckEdit = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.DocumentEditRepositoryItemButtonEdit = new DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit();
            this.DefaultDocumentTypeSchedulesGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.gridColumn7 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn8 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn9 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn10 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn11 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumn12 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RepasoDiarioCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.layoutControlGroup8 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem12 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem6 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.RepasoDiarioDateEdit = new DevExpress.XtraEditors.TimeEdit();
            this.layoutControlItem13 = new DevExpress.XtraLayout.LayoutControlItem();
            this.CuadreDiarioDateEdit = new DevExpress.XtraEditors.TimeEdit();
            this.CuadreDiarioCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.layoutControlGroup9 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem11 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem17 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem8 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.FielGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.CIECGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit2 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.PathGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit3 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.ConfiguracionAvanzadaSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.layoutControlItem18 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem9 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.DescargaWSCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.DescargaWSDateEdit = new DevExpress.XtraEditors.TimeEdit();
            this.layoutControlGroup3 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem7 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem8 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem10 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.VolumenSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.layoutControlItem9 = new DevExpress.XtraLayout.LayoutControlItem();
            this.DayVerificationOfMonthlyClosingsDateEdit = new DevExpress.XtraEditors.TimeEdit();
            this.layoutControlItem10 = new DevExpress.XtraLayout.LayoutControlItem();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.InstallationWizardControl)).BeginInit();
            this.InstallationWizardControl.SuspendLayout();
            this.SuspendLayout();
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.InstallationWizardControl);
            // 
            // InstallationWizardControl
            // 
            this.InstallationWizardControl.Controls.Add(this.WelcomeWizardPage);
            this.InstallationWizardControl.Controls.Add(this.WizardPageBasicConfiguration);
            this.InstallationWizardControl.Controls.Add(this.WizardPageProjects);
            this.InstallationWizardControl.Controls.Add(this.WizardPageDocumentsType);
            this.InstallationWizardControl.Controls.Add(this.WizardPageAutomaticTasks);
            this.InstallationWizardControl.Controls.Add(this.WizardPageCompletion);
            this.InstallationWizardControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.InstallationWizardControl.Name = "InstallationWizardControl";
            this.InstallationWizardControl.Pages.AddRange(new DevExpress.XtraWizard.BaseWizardPage[] {
            this.WelcomeWizardPage,
            this.WizardPageBasicConfiguration,
            this.WizardPageProjects,
            this.WizardPageDocumentsType,
            this.WizardPageAutomaticTasks,
            this.WizardPageCompletion});
            this.InstallationWizardControl.Text = "Asistente de Instalación";
            this.InstallationWizardControl.SelectedPageChanging += new DevExpress.XtraWizard.WizardPageChangingEventHandler(this.InstallationWizardControl_SelectedPageChanging);
            this.InstallationWizardControl.NextClick += new DevExpress.XtraWizard.WizardCommandButtonClickEventHandler(this.InstallationWizardControl_NextClick);
            this.InstallationWizardControl.FinishClick += new System.ComponentModel.CancelEventHandler(this.InstallationWizardControl_FinishClick);
            // 
            // WelcomeWizardPage
            // 
            this.WelcomeWizardPage.IntroductionText = "El asistente le ayudará a instalar y configurar el servicio de descargas del SAT.";
            this.WelcomeWizardPage.Name = "WelcomeWizardPage";
            this.WelcomeWizardPage.Text = "Bienvenido al asistente del servicio de descargas";
            // 
            // WizardPageBasicConfiguration
            // 
            this.WizardPageBasicConfiguration.Controls.Add(this.layoutControl1);
            this.WizardPageBasicConfiguration.DescriptionText = "Indique la ruta de instalación, el usuario de Windows y el usuario con el que se obtienen los proyectos.";
            this.WizardPageBasicConfiguration.Name = "WizardPageBasicConfiguration";
            this.WizardPageBasicConfiguration.Text = "Configuración básica";
            this.WizardPageBasicConfiguration.PageValidating += new DevExpress.XtraWizard.WizardPageValidatingEventHandler(this.WizardPageBasicConfiguration_PageValidating);
            // 
            // layoutControl1
            // 
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.Root = this.Root;
            this.layoutControl1.Controls.Add(this.InstallationPathButtonEdit);
            this.layoutControl1.Controls.Add(this.ServiceTypeComboBoxEdit);
            this.layoutControl1.Controls.Add(this.WindowsUserComboBoxEdit);
            this.layoutControl1.Controls.Add(this.PortSpinEdit);
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.InstallationPathButtonEdit;
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Text = "Ruta de instalación:";
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem1.Size = new System.Drawing.Size(560, 28);
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.ServiceTypeComboBoxEdit;
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Text = "Tipo de servicio:";
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 28);
            this.layoutControlItem2.Size = new System.Drawing.Size(560, 28);
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.WindowsUserComboBoxEdit;
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Text = "Usuario de Windows:";
            this.layoutControlItem3.Location = new System.Drawing.Point(0, 56);
            this.layoutControlItem3.Size = new System.Drawing.Size(560, 28);
            // 
            // layoutControlItem5
            // 
            this.layoutControlItem5.Control = this.PortSpinEdit;
            this.layoutControlItem5.Name = "layoutControlItem5";
            this.layoutControlItem5.Text = "Puerto:";
            this.layoutControlItem5.Location = new System.Drawing.Point(0, 84);
            this.layoutControlItem5.Size = new System.Drawing.Size(560, 28);
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1,
            this.layoutControlItem2,
            this.layoutControlItem3,
            this.layoutControlItem5});
            this.layoutControlGroup1.Name = "layoutControlGroup1";
            this.layoutControlGroup1.Text = "Servicio";
            this.layoutControlGroup1.Location = new System.Drawing.Point(0, 0);
            this.layoutControlGroup1.Size = new System.Drawing.Size(580, 142);
            this.layoutControl1.Controls.Add(this.PermissionSourceComboBoxEdit);
            this.layoutControl1.Controls.Add(this.MinetraUserLookUpEdit);
            // 
            // layoutControlItem6
            // 
            this.layoutControlItem6.Control = this.PermissionSourceComboBoxEdit;
            this.layoutControlItem6.Name = "layoutControlItem6";
            this.layoutControlItem6.Text = "Origen de los permisos:";
            this.layoutControlItem6.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem6.Size = new System.Drawing.Size(560, 28);
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.Control = this.MinetraUserLookUpEdit;
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Text = "Usuario Minetra:";
            this.layoutControlItem4.Location = new System.Drawing.Point(0, 28);
            this.layoutControlItem4.Size = new System.Drawing.Size(560, 28);
            // 
            // layoutControlGroup2
            // 
            this.layoutControlGroup2.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem6,
            this.layoutControlItem4});
            this.layoutControlGroup2.Name = "layoutControlGroup2";
            this.layoutControlGroup2.Text = "Permisos";
            this.layoutControlGroup2.Location = new System.Drawing.Point(0, 142);
            this.layoutControlGroup2.Size = new System.Drawing.Size(580, 86);
            // 
            // Root
            // 
            this.Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.Root.GroupBordersVisible = false;
            this.Root.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlGroup1,
            this.layoutControlGroup2});
            this.Root.Name = "Root";
            // 
            // WizardPageProjects
            // 
            this.WizardPageProjects.Controls.Add(this.layoutControl4);
            this.WizardPageProjects.DescriptionText = "Agregue los proyectos para los que el servicio descarga documentos.";
            this.WizardPageProjects.Name = "WizardPageProjects";
            this.WizardPageProjects.Text = "Proyectos";
            this.WizardPageProjects.PageValidating += new DevExpress.XtraWizard.WizardPageValidatingEventHandler(this.WizardPageProjects_PageValidating);
            // 
            // layoutControl4
            // 
            this.layoutControl4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl4.Name = "layoutControl4";
            this.layoutControl4.Root = this.layoutControlGroup6;
            this.layoutControl4.Controls.Add(this.ProjectsGridControl);
            this.layoutControl4.Controls.Add(this.AddProjectSimpleButton);
            this.layoutControl4.Controls.Add(this.RemoveProjectSimpleButton);
            // 
            // layoutControlItem27
            // 
            this.layoutControlItem27.Control = this.ProjectsGridControl;
            this.layoutControlItem27.Name = "layoutControlItem27";
            this.layoutControlItem27.TextVisible = false;
            this.layoutControlItem27.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem27.Size = new System.Drawing.Size(560, 200);
            // 
            // layoutControlItem28
            // 
            this.layoutControlItem28.Control = this.AddProjectSimpleButton;
            this.layoutControlItem28.Name = "layoutControlItem28";
            this.layoutControlItem28.TextVisible = false;
            this.layoutControlItem28.Location = new System.Drawing.Point(0, 200);
            this.layoutControlItem28.Size = new System.Drawing.Size(560, 28);
            // 
            // layoutControlItem29
            // 
            this.layoutControlItem29.Control = this.RemoveProjectSimpleButton;
            this.layoutControlItem29.Name = "layoutControlItem29";
            this.layoutControlItem29.TextVisible = false;
            this.layoutControlItem29.Location = new System.Drawing.Point(0, 228);
            this.layoutControlItem29.Size = new System.Drawing.Size(560, 28);
            // 
            // layoutControlGroup6
            // 
            this.layoutControlGroup6.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup6.GroupBordersVisible = false;
            this.layoutControlGroup6.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem27,
            this.layoutControlItem28,
            this.layoutControlItem29});
            this.layoutControlGroup6.Name = "layoutControlGroup6";
            // 
            // WizardPageAutomaticTasks
            // 
            this.WizardPageAutomaticTasks.Controls.Add(this.layoutControl3);
            this.WizardPageAutomaticTasks.DescriptionText = "Seleccione las tareas que el servicio ejecuta y su horario.";
            this.WizardPageAutomaticTasks.Name = "WizardPageAutomaticTasks";
            this.WizardPageAutomaticTasks.Text = "Tareas automáticas";
            // 
            // layoutControl3
            // 
            this.layoutControl3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl3.Name = "layoutControl3";
            this.layoutControl3.Root = this.layoutControlGroup5;
            this.layoutControl3.Controls.Add(this.RepasoDiarioCheckEdit);
            this.layoutControl3.Controls.Add(this.RepasoDiarioDateEdit);
            // 
            // layoutControlItem12
            // 
            this.layoutControlItem12.Control = this.RepasoDiarioCheckEdit;
            this.layoutControlItem12.Name = "layoutControlItem12";
            this.layoutControlItem12.TextVisible = false;
            this.layoutControlItem12.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem12.Size = new System.Drawing.Size(560, 28);
            // 
            // layoutControlItem13
            // 
            this.layoutControlItem13.Control = this.RepasoDiarioDateEdit;
            this.layoutControlItem13.Name = "layoutControlItem13";
            this.layoutControlItem13.Text = "Hora:";
            this.layoutControlItem13.Location = new System.Drawing.Point(0, 28);
            this.layoutControlItem13.Size = new System.Drawing.Size(560, 28);
            // 
            // emptySpaceItem6
            // 
            this.emptySpaceItem6.Name = "emptySpaceItem6";
            this.emptySpaceItem6.Location = new System.Drawing.Point(0, 56);
            this.emptySpaceItem6.Size = new System.Drawing.Size(560, 28);
            // 
            // layoutControlGroup8
            // 
            this.layoutControlGroup8.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem12,
            this.layoutControlItem13,
            this.emptySpaceItem6});
            this.layoutControlGroup8.Name = "layoutControlGroup8";
            this.layoutControlGroup8.Text = "Repaso diario";
            this.layoutControlGroup8.Location = new System.Drawing.Point(0, 0);
            this.layoutControlGroup8.Size = new System.Drawing.Size(580, 114);
            this.layoutControl3.Controls.Add(this.CuadreDiarioCheckEdit);
            this.layoutControl3.Controls.Add(this.CuadreDiarioDateEdit);
            // 
            // layoutControlItem11
            // 
            this.layoutControlItem11.Control = this.CuadreDiarioCheckEdit;
            this.layoutControlItem11.Name = "layoutControlItem11";
            this.layoutControlItem11.TextVisible = false;
            this.layoutControlItem11.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem11.Size = new System.Drawing.Size(560, 28);
            // 
            // layoutControlItem17
            // 
            this.layoutControlItem17.Control = this.CuadreDiarioDateEdit;
            this.layoutControlItem17.Name = "layoutControlItem17";
            this.layoutControlItem17.Text = "Hora:";
            this.layoutControlItem17.Location = new System.Drawing.Point(0, 28);
            this.layoutControlItem17.Size = new System.Drawing.Size(560, 28);
            // 
            // emptySpaceItem8
            // 
            this.emptySpaceItem8.Name = "emptySpaceItem8";
            this.emptySpaceItem8.Location = new System.Drawing.Point(0, 56);
            this.emptySpaceItem8.Size = new System.Drawing.Size(560, 28);
            // 
            // layoutControlGroup9
            // 
            this.layoutControlGroup9.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem11,
            this.layoutControlItem17,
            this.emptySpaceItem8});
            this.layoutControlGroup9.Name = "layoutControlGroup9";
            this.layoutControlGroup9.Text = "Cuadre diario";
            this.layoutControlGroup9.Location = new System.Drawing.Point(0, 114);
            this.layoutControlGroup9.Size = new System.Drawing.Size(580, 114);
            this.layoutControl3.Controls.Add(this.CanceledCheckEdit);
            this.layoutControl3.Controls.Add(this.CanceledDateEdit);
            // 
            // layoutControlItem14
            // 
            this.layoutControlItem14.Control = this.CanceledCheckEdit;
            this.layoutControlItem14.Name = "layoutControlItem14";
            this.layoutControlItem14.TextVisible = false;
            this.layoutControlItem14.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem14.Size = new System.Drawing.Size(560, 28);
            // 
            // layoutControlItem23
            // 
            this.layoutControlItem23.Control = this.CanceledDateEdit;
            this.layoutControlItem23.Name = "layoutControlItem23";
            this.layoutControlItem23.Text = "Hora:";
            this.layoutControlItem23.Location = new System.Drawing.Point(0, 28);
            this.layoutControlItem23.Size = new System.Drawing.Size(560, 28);
            // 
            // emptySpaceItem1
            // 
            this.emptySpaceItem1.Name = "emptySpaceItem1";
            this.emptySpaceItem1.Location = new System.Drawing.Point(0, 56);
            this.emptySpaceItem1.Size = new System.Drawing.Size(560, 28);
            // 
            // layoutControlGroup11
            // 
            this.layoutControlGroup11.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem14,
            this.layoutControlItem23,
            this.emptySpaceItem1});
            this.layoutControlGroup11.Name = "layoutControlGroup11";
            this.layoutControlGroup11.Text = "Verificación de cancelados";
            this.layoutControlGroup11.Location = new System.Drawing.Point(0, 228);
            this.layoutControlGroup11.Size = new System.Drawing.Size(580, 114);
            this.layoutControl3.Controls.Add(this.CuadresCheckEdit);
            this.layoutControl3.Controls.Add(this.CuadresDateEdit);
            // 
            // layoutControlItem15
            // 
            this.layoutControlItem15.Control = this.CuadresCheckEdit;
            this.layoutControlItem15.Name = "layoutControlItem15";
            this.layoutControlItem15.TextVisible = false;
            this.layoutControlItem15.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem15.Size = new System.Drawing.Size(560, 28);
            // 
            // layoutControlItem22
            // 
            this.layoutControlItem22.Control = this.CuadresDateEdit;
            this.layoutControlItem22.Name = "layoutControlItem22";
            this.layoutControlItem22.Text = "Hora:";
            this.layoutControlItem22.Location = new System.Drawing.Point(0, 28);
            this.layoutControlItem22.Size = new System.Drawing.Size(560, 28);
            // 
            // emptySpaceItem2
            // 
            this.emptySpaceItem2.Name = "emptySpaceItem2";
            this.emptySpaceItem2.Location = new System.Drawing.Point(0, 56);
            this.emptySpaceItem2.Size = new System.Drawing.Size(560, 28);
            // 
            // layoutControlGroup12
            // 
            this.layoutControlGroup12.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem15,
            this.layoutControlItem22,
            this.emptySpaceItem2});
            this.layoutControlGroup12.Name = "layoutControlGroup12";
            this.layoutControlGroup12.Text = "Cuadres globales";
            this.layoutControlGroup12.Location = new System.Drawing.Point(0, 342);
            this.layoutControlGroup12.Size = new System.Drawing.Size(580, 114);
            this.layoutControl3.Controls.Add(this.MonthlyClosingsCheckEdit);
            this.layoutControl3.Controls.Add(this.DayVerificationOfMonthlyClosingsSpinEdit);
            this.layoutControl3.Controls.Add(this.DayVerificationOfMonthlyClosingsDateEdit);
            // 
            // layoutControlItem16
            // 
            this.layoutControlItem16.Control = this.MonthlyClosingsCheckEdit;
            this.layoutControlItem16.Name = "layoutControlItem16";
            this.layoutControlItem16.TextVisible = false;
            this.layoutControlItem16.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem16.Size = new System.Drawing.Size(560, 28);
            // 
            // layoutControlItem20
            // 
            this.layoutControlItem20.Control = this.DayVerificationOfMonthlyClosingsSpinEdit;
            this.layoutControlItem20.Name = "layoutControlItem20";
            this.layoutControlItem20.Text = "Día del mes:";
            this.layoutControlItem20.Location = new System.Drawing.Point(0, 28);
            this.layoutControlItem20.Size = new System.Drawing.Size(560, 28);
            // 
            // layoutControlItem10
            // 
            this.layoutControlItem10.Control = this.DayVerificationOfMonthlyClosingsDateEdit;
            this.layoutControlItem10.Name = "layoutControlItem10";
            this.layoutControlItem10.Text = "Hora:";
            this.layoutControlItem10.Location = new System.Drawing.Point(0, 56);
            this.layoutControlItem10.Size = new System.Drawing.Size(560, 28);
            // 
            // emptySpaceItem7
            // 
            this.emptySpaceItem7.Name = "emptySpaceItem7";
            this.emptySpaceItem7.Location = new System.Drawing.Point(0, 84);
            this.emptySpaceItem7.Size = new System.Drawing.Size(560, 28);
            // 
            // layoutControlGroup13
            // 
            this.layoutControlGroup13.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem16,
            this.layoutControlItem20,
            this.layoutControlItem10,
            this.emptySpaceItem7});
            this.layoutControlGroup13.Name = "layoutControlGroup13";
            this.layoutControlGroup13.Text = "Cierres mensuales";
            this.layoutControlGroup13.Location = new System.Drawing.Point(0, 456);
            this.layoutControlGroup13.Size = new System.Drawing.Size(580, 142);
            this.layoutControl3.Controls.Add(this.DescargaWSCheckEdit);
            this.layoutControl3.Controls.Add(this.DescargaWSDateEdit);
            // 
            // layoutControlItem7
            // 
            this.layoutControlItem7.Control = this.DescargaWSCheckEdit;
            this.layoutControlItem7.Name = "layoutControlItem7";
            this.layoutControlItem7.TextVisible = false;
            this.layoutControlItem7.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem7.Size = new System.Drawing.Size(560, 28);
            // 
            // layoutControlItem8
            // 
            this.layoutControlItem8.Control = this.DescargaWSDateEdit;
            this.layoutControlItem8.Name = "layoutControlItem8";
            this.layoutControlItem8.Text = "Hora:";
            this.layoutControlItem8.Location = new System.Drawing.Point(0, 28);
            this.layoutControlItem8.Size = new System.Drawing.Size(560, 28);
            // 
            // emptySpaceItem10
            // 
            this.emptySpaceItem10.Name = "emptySpaceItem10";
            this.emptySpaceItem10.Location = new System.Drawing.Point(0, 56);
            this.emptySpaceItem10.Size = new System.Drawing.Size(560, 28);
            // 
            // layoutControlGroup3
            // 
            this.layoutControlGroup3.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem7,
            this.layoutControlItem8,
            this.emptySpaceItem10});
            this.layoutControlGroup3.Name = "layoutControlGroup3";
            this.layoutControlGroup3.Text = "Parámetros de descarga WS";
            this.layoutControlGroup3.Location = new System.Drawing.Point(0, 598);
            this.layoutControlGroup3.Size = new System.Drawing.Size(580, 114);
            this.layoutControl3.Controls.Add(this.ConfiguracionAvanzadaSimpleButton);
            this.layoutControl3.Controls.Add(this.VolumenSimpleButton);
            // 
            // layoutControlItem18
            // 
            this.layoutControlItem18.Control = this.ConfiguracionAvanzadaSimpleButton;
            this.layoutControlItem18.Name = "layoutControlItem18";
            this.layoutControlItem18.TextVisible = false;
            this.layoutControlItem18.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem18.Size = new System.Drawing.Size(560, 28);
            // 
            // layoutControlItem9
            // 
            this.layoutControlItem9.Control = this.VolumenSimpleButton;
            this.layoutControlItem9.Name = "layoutControlItem9";
            this.layoutControlItem9.TextVisible = false;
            this.layoutControlItem9.Location = new System.Drawing.Point(0, 28);
            this.layoutControlItem9.Size = new System.Drawing.Size(560, 28);
            // 
            // emptySpaceItem9
            // 
            this.emptySpaceItem9.Name = "emptySpaceItem9";
            this.emptySpaceItem9.Location = new System.Drawing.Point(0, 56);
            this.emptySpaceItem9.Size = new System.Drawing.Size(560, 28);
            // 
            // emptySpaceItem3
            // 
            this.emptySpaceItem3.Name = "emptySpaceItem3";
            this.emptySpaceItem3.Location = new System.Drawing.Point(0, 84);
            this.emptySpaceItem3.Size = new System.Drawing.Size(560, 28);
            // 
            // emptySpaceItem4
            // 
            this.emptySpaceItem4.Name = "emptySpaceItem4";
            this.emptySpaceItem4.Location = new System.Drawing.Point(0, 112);
            this.emptySpaceItem4.Size = new System.Drawing.Size(560, 28);
            // 
            // emptySpaceItem5
            // 
            this.emptySpaceItem5.Name = "emptySpaceItem5";
            this.emptySpaceItem5.Location = new System.Drawing.Point(0, 140);
            this.emptySpaceItem5.Size = new System.Drawing.Size(560, 28);
            // 
            // layoutControlGroup7
            // 
            this.layoutControlGroup7.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem18,
            this.layoutControlItem9,
            this.emptySpaceItem9,
            this.emptySpaceItem3,
            this.emptySpaceItem4,
            this.emptySpaceItem5});
            this.layoutControlGroup7.Name = "layoutControlGroup7";
            this.layoutControlGroup7.Text = "Opciones";
            this.layoutControlGroup7.Location = new System.Drawing.Point(0, 712);
            this.layoutControlGroup7.Size = new System.Drawing.Size(580, 198);
            // 
            // layoutControlGroup5
            // 
            this.layoutControlGroup5.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup5.GroupBordersVisible = false;
            this.layoutControlGroup5.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlGroup8,
            this.layoutControlGroup9,
            this.layoutControlGroup11,
            this.layoutControlGroup12,
            this.layoutControlGroup13,
            this.layoutControlGroup3,
            this.layoutControlGroup7});
            this.layoutControlGroup5.Name = "layoutControlGroup5";
            // 
            // WizardPageDocumentsType
            // 
            this.WizardPageDocumentsType.Controls.Add(this.DocumentsTypesGridControl);
            this.WizardPageDocumentsType.DescriptionText = "Active los documentos que el centro de descargas obtiene y edite sus horarios por defecto.";
            this.WizardPageDocumentsType.Name = "WizardPageDocumentsType";
            this.WizardPageDocumentsType.Text = "Tipos de documento";
            this.WizardPageDocumentsType.PageInit += new System.EventHandler(this.WizardPageDocumentsType_PageInit);
            // 
            // DocumentsTypesGridControl
            // 
            this.DocumentsTypesGridControl.Dock = System.Windows.Forms.DockStyle.Fill;
            gridLevelNode1.LevelTemplate = this.DefaultDocumentTypeSchedulesGridView;
            gridLevelNode1.RelationName = "DefaultValues";
            this.DocumentsTypesGridControl.LevelTree.Nodes.AddRange(new DevExpress.XtraGrid.GridLevelNode[] {
            gridLevelNode1});
            this.DocumentsTypesGridControl.MainView = this.DocumentsTypesGridView;
            this.DocumentsTypesGridControl.Name = "DocumentsTypesGridControl";
            this.DocumentsTypesGridControl.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.StatusRepositoryItemCheckEdit,
            this.DocumentEditRepositoryItemButtonEdit});
            this.DocumentsTypesGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.DefaultDocumentTypeSchedulesGridView,
            this.DocumentsTypesGridView});
            // 
            // DocumentsTypesGridView
            // 
            this.DocumentsTypesGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.gridColumn2});
            this.DocumentsTypesGridView.GridControl = this.DocumentsTypesGridControl;
            this.DocumentsTypesGridView.Name = "DocumentsTypesGridView";
            // 
            // gridColumn2
            // 
            this.gridColumn2.Caption = "Documento";
            this.gridColumn2.FieldName = "Name";
            this.gridColumn2.Name = "gridColumn2";
            this.gridColumn2.Visible = true;
            this.gridColumn2.VisibleIndex = 0;
            this.DocumentsTypesGridView.MasterRowGetRelationDisplayCaption += new DevExpress.XtraGrid.Views.Grid.MasterRowGetRelationNameEventHandler(this.DocumentsTypesGridView_MasterRowGetRelationDisplayCaption);
            // 
            // DefaultDocumentTypeSchedulesGridView
            // 
            this.DefaultDocumentTypeSchedulesGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.gridColumn7,
            this.gridColumn8,
            this.gridColumn9,
            this.gridColumn10,
            this.gridColumn11,
            this.gridColumn12});
            this.DefaultDocumentTypeSchedulesGridView.GridControl = this.DocumentsTypesGridControl;
            this.DefaultDocumentTypeSchedulesGridView.Name = "DefaultDocumentTypeSchedulesGridView";
            // 
            // gridColumn7
            // 
            this.gridColumn7.Caption = "Programación";
            this.gridColumn7.FieldName = "Name";
            this.gridColumn7.Name = "gridColumn7";
            this.gridColumn7.Visible = true;
            this.gridColumn7.VisibleIndex = 0;
            // 
            // gridColumn8
            // 
            this.gridColumn8.Caption = "Activo";
            this.gridColumn8.ColumnEdit = this.StatusRepositoryItemCheckEdit;
            this.gridColumn8.FieldName = "Status";
            this.gridColumn8.Name = "gridColumn8";
            this.gridColumn8.Visible = true;
            this.gridColumn8.VisibleIndex = 1;
            // 
            // gridColumn9
            // 
            this.gridColumn9.Caption = "Hora de ejecución";
            this.gridColumn9.FieldName = "DefaultExecutionTime";
            this.gridColumn9.Name = "gridColumn9";
            this.gridColumn9.Visible = true;
            this.gridColumn9.VisibleIndex = 2;
            // 
            // gridColumn10
            // 
            this.gridColumn10.Caption = "Periodicidad";
            this.gridColumn10.FieldName = "DefaultPeriodicity";
            this.gridColumn10.Name = "gridColumn10";
            this.gridColumn10.Visible = true;
            this.gridColumn10.VisibleIndex = 3;
            // 
            // gridColumn11
            // 
            this.gridColumn11.Caption = "Automático";
            this.gridColumn11.FieldName = "Automatic";
            this.gridColumn11.Name = "gridColumn11";
            this.gridColumn11.Visible = true;
            this.gridColumn11.VisibleIndex = 4;
            // 
            // gridColumn12
            // 
            this.gridColumn12.Caption = "Editar";
            this.gridColumn12.ColumnEdit = this.DocumentEditRepositoryItemButtonEdit;
            this.gridColumn12.FieldName = "Id";
            this.gridColumn12.Name = "gridColumn12";
            this.gridColumn12.Visible = true;
            this.gridColumn12.VisibleIndex = 5;
            // 
            // StatusRepositoryItemCheckEdit
            // 
            this.StatusRepositoryItemCheckEdit.Name = "StatusRepositoryItemCheckEdit";
            // 
            // DocumentEditRepositoryItemButtonEdit
            // 
            this.DocumentEditRepositoryItemButtonEdit.Name = "DocumentEditRepositoryItemButtonEdit";
            this.DocumentEditRepositoryItemButtonEdit.Click += new System.EventHandler(this.DocumentEditRepositoryItemButtonEdit_Click);
            // 
            // ProjectsGridControl
            // 
            this.ProjectsGridControl.MainView = this.ProjectsGridView;
            this.ProjectsGridControl.Name = "ProjectsGridControl";
            this.ProjectsGridControl.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemCheckEdit1,
            this.repositoryItemCheckEdit2,
            this.repositoryItemCheckEdit3});
            this.ProjectsGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.ProjectsGridView});
            // 
            // ProjectsGridView
            // 
            this.ProjectsGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.ProjectIdGridColumn,
            this.ProjectNameGridColumn,
            this.FielGridColumn,
            this.CIECGridColumn,
            this.PathGridColumn});
            this.ProjectsGridView.GridControl = this.ProjectsGridControl;
            this.ProjectsGridView.Name = "ProjectsGridView";
            // 
            // ProjectIdGridColumn
            // 
            this.ProjectIdGridColumn.Caption = "Id";
            this.ProjectIdGridColumn.FieldName = "Id";
            this.ProjectIdGridColumn.Name = "ProjectIdGridColumn";
            this.ProjectIdGridColumn.Visible = true;
            this.ProjectIdGridColumn.VisibleIndex = 0;
            // 
            // ProjectNameGridColumn
            // 
            this.ProjectNameGridColumn.Caption = "Proyecto";
            this.ProjectNameGridColumn.FieldName = "Name";
            this.ProjectNameGridColumn.Name = "ProjectNameGridColumn";
            this.ProjectNameGridColumn.Visible = true;
            this.ProjectNameGridColumn.VisibleIndex = 1;
            // 
            // FielGridColumn
            // 
            this.FielGridColumn.Caption = "e.firma";
            this.FielGridColumn.ColumnEdit = this.repositoryItemCheckEdit1;
            this.FielGridColumn.FieldName = "fiel";
            this.FielGridColumn.Name = "FielGridColumn";
            this.FielGridColumn.Visible = true;
            this.FielGridColumn.VisibleIndex = 2;
            // 
            // CIECGridColumn
            // 
            this.CIECGridColumn.Caption = "CIEC";
            this.CIECGridColumn.ColumnEdit = this.repositoryItemCheckEdit2;
            this.CIECGridColumn.FieldName = "ciec";
            this.CIECGridColumn.Name = "CIECGridColumn";
            this.CIECGridColumn.Visible = true;
            this.CIECGridColumn.VisibleIndex = 3;
            // 
            // PathGridColumn
            // 
            this.PathGridColumn.Caption = "Ruta";
            this.PathGridColumn.ColumnEdit = this.repositoryItemCheckEdit3;
            this.PathGridColumn.FieldName = "path";
            this.PathGridColumn.Name = "PathGridColumn";
            this.PathGridColumn.Visible = true;
            this.PathGridColumn.VisibleIndex = 4;
            // 
            // repositoryItemCheckEdit1
            // 
            this.repositoryItemCheckEdit1.Name = "repositoryItemCheckEdit1";
            // 
            // repositoryItemCheckEdit2
            // 
            this.repositoryItemCheckEdit2.Name = "repositoryItemCheckEdit2";
            // 
            // repositoryItemCheckEdit3
            // 
            this.repositoryItemCheckEdit3.Name = "repositoryItemCheckEdit3";
            // 
            // AddProjectSimpleButton
            // 
            this.AddProjectSimpleButton.Name = "AddProjectSimpleButton";
            this.AddProjectSimpleButton.Text = "Agregar proyecto";
            this.AddProjectSimpleButton.Click += new System.EventHandler(this.AddProjectSimpleButton_Click);
            // 
            // RemoveProjectSimpleButton
            // 
            this.RemoveProjectSimpleButton.Name = "RemoveProjectSimpleButton";
            this.RemoveProjectSimpleButton.Text = "Quitar proyecto";
            this.RemoveProjectSimpleButton.Click += new System.EventHandler(this.RemoveProjectSimpleButton_Click);
            // 
            // ConfiguracionAvanzadaSimpleButton
            // 
            this.ConfiguracionAvanzadaSimpleButton.Name = "ConfiguracionAvanzadaSimpleButton";
            this.ConfiguracionAvanzadaSimpleButton.Text = "Configuración avanzada";
            this.ConfiguracionAvanzadaSimpleButton.Click += new System.EventHandler(this.ConfiguracionAvanzadaSimpleButton_Click);
            // 
            // VolumenSimpleButton
            // 
            this.VolumenSimpleButton.Name = "VolumenSimpleButton";
            this.VolumenSimpleButton.Text = "Volumen de facturación";
            this.VolumenSimpleButton.Click += new System.EventHandler(this.VolumenSimpleButton_Click);
            // 
            // InstallationPathButtonEdit
            // 
            this.InstallationPathButtonEdit.Name = "InstallationPathButtonEdit";
            this.InstallationPathButtonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.InstallationPathButtonEdit.Properties.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.InstallationPathButtonEdit_Properties_ButtonClick);
            this.InstallationPathButtonEdit.DoubleClick += new System.EventHandler(this.InstallationPathButtonEdit_DoubleClick);
            // 
            // ServiceTypeComboBoxEdit
            // 
            this.ServiceTypeComboBoxEdit.Name = "ServiceTypeComboBoxEdit";
            this.ServiceTypeComboBoxEdit.Properties.Items.AddRange(new object[] {
            "Calendario de tareas"});
            this.ServiceTypeComboBoxEdit.EditValue = "Calendario de tareas";
            this.ServiceTypeComboBoxEdit.Properties.ReadOnly = true;
            // 
            // WindowsUserComboBoxEdit
            // 
            this.WindowsUserComboBoxEdit.Name = "WindowsUserComboBoxEdit";
            this.WindowsUserComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo),
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis)});
            this.WindowsUserComboBoxEdit.Properties.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.WindowsUserComboBoxEdit_Properties_ButtonClick);
            // 
            // PortSpinEdit
            // 
            this.PortSpinEdit.Name = "PortSpinEdit";
            this.PortSpinEdit.Properties.MaxValue = new decimal(new int[] { 65535, 0, 0, 0 });
            // 
            // PermissionSourceComboBoxEdit
            // 
            this.PermissionSourceComboBoxEdit.Name = "PermissionSourceComboBoxEdit";
            this.PermissionSourceComboBoxEdit.Properties.Items.AddRange(new object[] {
            "Base de datos"});
            this.PermissionSourceComboBoxEdit.EditValue = "Base de datos";
            this.PermissionSourceComboBoxEdit.Properties.ReadOnly = true;
            // 
            // MinetraUserLookUpEdit
            // 
            this.MinetraUserLookUpEdit.Name = "MinetraUserLookUpEdit";
            this.MinetraUserLookUpEdit.EditValueChanged += new System.EventHandler(this.MinetraUserLookUpEdit_EditValueChanged);
            // 
            // RepasoDiarioCheckEdit
            // 
            this.RepasoDiarioCheckEdit.Name = "RepasoDiarioCheckEdit";
            this.RepasoDiarioCheckEdit.Properties.Caption = "Repaso diario";
            // 
            // CuadreDiarioCheckEdit
            // 
            this.CuadreDiarioCheckEdit.Name = "CuadreDiarioCheckEdit";
            this.CuadreDiarioCheckEdit.Properties.Caption = "Cuadre diario";
            // 
            // CanceledCheckEdit
            // 
            this.CanceledCheckEdit.Name = "CanceledCheckEdit";
            this.CanceledCheckEdit.Properties.Caption = "Verificación de cancelados";
            // 
            // CuadresCheckEdit
            // 
            this.CuadresCheckEdit.Name = "CuadresCheckEdit";
            this.CuadresCheckEdit.Properties.Caption = "Cuadres globales";
            // 
            // MonthlyClosingsCheckEdit
            // 
            this.MonthlyClosingsCheckEdit.Name = "MonthlyClosingsCheckEdit";
            this.MonthlyClosingsCheckEdit.Properties.Caption = "Cierres mensuales";
            // 
            // DescargaWSCheckEdit
            // 
            this.DescargaWSCheckEdit.Name = "DescargaWSCheckEdit";
            this.DescargaWSCheckEdit.Properties.Caption = "Parámetros de descarga WS";
            // 
            // RepasoDiarioDateEdit
            // 
            this.RepasoDiarioDateEdit.EditValue = new System.DateTime(2000, 1, 1, 0, 0, 0, 0);
            this.RepasoDiarioDateEdit.Name = "RepasoDiarioDateEdit";
            // 
            // CuadreDiarioDateEdit
            // 
            this.CuadreDiarioDateEdit.EditValue = new System.DateTime(2000, 1, 1, 0, 0, 0, 0);
            this.CuadreDiarioDateEdit.Name = "CuadreDiarioDateEdit";
            // 
            // CanceledDateEdit
            // 
            this.CanceledDateEdit.EditValue = new System.DateTime(2000, 1, 1, 0, 0, 0, 0);
            this.CanceledDateEdit.Name = "CanceledDateEdit";
            // 
            // CuadresDateEdit
            // 
            this.CuadresDateEdit.EditValue = new System.DateTime(2000, 1, 1, 0, 0, 0, 0);
            this.CuadresDateEdit.Name = "CuadresDateEdit";
            // 
            // DayVerificationOfMonthlyClosingsDateEdit
            // 
            this.DayVerificationOfMonthlyClosingsDateEdit.EditValue = new System.DateTime(2000, 1, 1, 0, 0, 0, 0);
            this.DayVerificationOfMonthlyClosingsDateEdit.Name = "DayVerificationOfMonthlyClosingsDateEdit";
            // 
            // DescargaWSDateEdit
            // 
            this.DescargaWSDateEdit.EditValue = new System.DateTime(2000, 1, 1, 0, 0, 0, 0);
            this.DescargaWSDateEdit.Name = "DescargaWSDateEdit";
            // 
            // DayVerificationOfMonthlyClosingsSpinEdit
            // 
            this.DayVerificationOfMonthlyClosingsSpinEdit.EditValue = new decimal(new int[] { 5, 0, 0, 0 });
            this.DayVerificationOfMonthlyClosingsSpinEdit.Name = "DayVerificationOfMonthlyClosingsSpinEdit";
            this.DayVerificationOfMonthlyClosingsSpinEdit.Properties.MaxValue = new decimal(new int[] { 28, 0, 0, 0 });
            this.DayVerificationOfMonthlyClosingsSpinEdit.Properties.MinValue = new decimal(new int[] { 1, 0, 0, 0 });
            // 
            // WizardPageCompletion
            // 
            this.WizardPageCompletion.Controls.Add(this.StartServiceCheckEdit);
            this.WizardPageCompletion.IntroductionText = "El servicio quedó instalado y configurado.";
            this.WizardPageCompletion.Name = "WizardPageCompletion";
            this.WizardPageCompletion.Text = "Configuración terminada";
            // 
            // StartServiceCheckEdit
            // 
            this.StartServiceCheckEdit.EditValue = true;
            this.StartServiceCheckEdit.Location = new System.Drawing.Point(19, 241);
            this.StartServiceCheckEdit.Name = "StartServiceCheckEdit";
            this.StartServiceCheckEdit.Properties.Caption = "Iniciar servicio";
            this.StartServiceCheckEdit.Size = new System.Drawing.Size(264, 20);
            // 
            // xSPC500012
            // 
            this.ClientSize = new System.Drawing.Size(800, 600);
            this.Name = "xSPC500012";
            this.Text = "Asistente de Instalación.";
            this.Load += new System.EventHandler(this.xSPC500012_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.InstallationWizardControl)).EndInit();
            this.InstallationWizardControl.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
