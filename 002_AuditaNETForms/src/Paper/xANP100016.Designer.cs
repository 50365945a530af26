namespace AuditaNET.Forms.Paper
{
    partial class xANP100016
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANP100016));
            this.splashScreenManager1 = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), true, true);
            this.groupControl1 = new DevExpress.XtraEditors.GroupControl();
            this.ExcluirIncluircheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ObligatoriodgroupControl = new DevExpress.XtraEditors.GroupControl();
            this.groupControlObligatoriosSAP = new DevExpress.XtraEditors.GroupControl();
            this.DoctoRegistroCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.CompanyCodecheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.TipodeCambiocheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ProfitCentercheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.UUIDFacturacheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.NumerodeProveedorcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.MontoMNcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.RFCProveedorcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.MontoPagocheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.NombrecheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.MontoMLcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.FechaRegistrocheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.DoctoPagocheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.MontocheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.FechaPagocheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.MonedacheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.FacturacheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.layoutControl3 = new DevExpress.XtraLayout.LayoutControl();
            this.layoutControlGroup3 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.groupControl9 = new DevExpress.XtraEditors.GroupControl();
            this.GenerarSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.DetallescheckEdit = new DevExpress.XtraEditors.RadioGroup();
            this.groupControl3 = new DevExpress.XtraEditors.GroupControl();
            this.TodoscheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ContactosgroupControl = new DevExpress.XtraEditors.GroupControl();
            this.CCCorreocheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.CCTel1checkEdit = new DevExpress.XtraEditors.CheckEdit();
            this.CCCompanyCodeCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.CCNombreContactocheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.CCPlantacheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ProveedoresgroupControl = new DevExpress.XtraEditors.GroupControl();
            this.PVCorreocheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.PVTelefono1CheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.PVNumeroVendorcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.PVNombreProveedorCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.SATgroupControl = new DevExpress.XtraEditors.GroupControl();
            this.MontoFactura = new DevExpress.XtraEditors.CheckEdit();
            this.NodosPago = new DevExpress.XtraEditors.CheckEdit();
            this.Dif_Pago = new DevExpress.XtraEditors.CheckEdit();
            this.Dif_Factura = new DevExpress.XtraEditors.CheckEdit();
            this.SATReferenciacheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.SATUUIDFacturacheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.SATMontocheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.SATMonedacheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.SATRFCReceptorcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.SATNombreEmisorcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.SATRFCEmisorcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.SATFechaEmisorcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.SATEmitidocheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.SATUUIDComplcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.SATFolioFacturacheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.layoutControl2 = new DevExpress.XtraLayout.LayoutControl();
            this.StatuscomboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.layoutControlGroup2 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.FHAFINdateEdit = new DevExpress.XtraEditors.DateEdit();
            this.FHAINIdateEdit = new DevExpress.XtraEditors.DateEdit();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.ProveedorgroupControl = new DevExpress.XtraEditors.GroupControl();
            this.ValidarProveedores = new DevExpress.XtraTab.XtraTabControl();
            this.IncluirxtraTabPage = new DevExpress.XtraTab.XtraTabPage();
            this.IncluirgridControl = new DevExpress.XtraGrid.GridControl();
            this.IncluirgridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.IncluirNumeroProveedor = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IncluirEstatus = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.VaciarInluirsimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.ExcluirxtraTabPage = new DevExpress.XtraTab.XtraTabPage();
            this.VaciarListaExclusionsimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.ExcluirgridControl = new DevExpress.XtraGrid.GridControl();
            this.ExcluirgridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.ExluirNumeroProveedor = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ExcluirEstatus = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit2 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.IntervalosxtraTabPage = new DevExpress.XtraTab.XtraTabPage();
            this.FintextEdit = new DevExpress.XtraEditors.TextEdit();
            this.labelControl2 = new DevExpress.XtraEditors.LabelControl();
            this.IniciotextEdit = new DevExpress.XtraEditors.TextEdit();
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.TipoCambioSAT = new DevExpress.XtraEditors.CheckEdit();
            this.Dif_SAT = new DevExpress.XtraEditors.CheckEdit();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).BeginInit();
            this.groupControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ExcluirIncluircheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ObligatoriodgroupControl)).BeginInit();
            this.ObligatoriodgroupControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupControlObligatoriosSAP)).BeginInit();
            this.groupControlObligatoriosSAP.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.DoctoRegistroCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.CompanyCodecheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipodeCambiocheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProfitCentercheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.UUIDFacturacheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.NumerodeProveedorcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MontoMNcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RFCProveedorcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MontoPagocheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.NombrecheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MontoMLcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FechaRegistrocheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DoctoPagocheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MontocheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FechaPagocheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonedacheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FacturacheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl9)).BeginInit();
            this.groupControl9.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.DetallescheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl3)).BeginInit();
            this.groupControl3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.TodoscheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ContactosgroupControl)).BeginInit();
            this.ContactosgroupControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.CCCorreocheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.CCTel1checkEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.CCCompanyCodeCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.CCNombreContactocheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.CCPlantacheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProveedoresgroupControl)).BeginInit();
            this.ProveedoresgroupControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PVCorreocheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PVTelefono1CheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PVNumeroVendorcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PVNombreProveedorCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATgroupControl)).BeginInit();
            this.SATgroupControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.MontoFactura.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.NodosPago.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Dif_Pago.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Dif_Factura.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATReferenciacheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATUUIDFacturacheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATMontocheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATMonedacheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATRFCReceptorcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATNombreEmisorcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATRFCEmisorcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATFechaEmisorcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATEmitidocheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATUUIDComplcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATFolioFacturacheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl2)).BeginInit();
            this.layoutControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.StatuscomboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.FHAFINdateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FHAFINdateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FHAINIdateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FHAINIdateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProveedorgroupControl)).BeginInit();
            this.ProveedorgroupControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ValidarProveedores)).BeginInit();
            this.ValidarProveedores.SuspendLayout();
            this.IncluirxtraTabPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.IncluirgridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.IncluirgridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).BeginInit();
            this.ExcluirxtraTabPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ExcluirgridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ExcluirgridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).BeginInit();
            this.IntervalosxtraTabPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.FintextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.IniciotextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoCambioSAT.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Dif_SAT.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Size = new System.Drawing.Size(556, 49);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.ProveedorgroupControl);
            this.ClientPanel.Controls.Add(this.groupControl1);
            this.ClientPanel.Size = new System.Drawing.Size(556, 640);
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
            // splashScreenManager1
            // 
            this.splashScreenManager1.ClosingDelay = 500;
            // 
            // groupControl1
            // 
            this.groupControl1.Controls.Add(this.ExcluirIncluircheckEdit);
            this.groupControl1.Controls.Add(this.ObligatoriodgroupControl);
            this.groupControl1.Controls.Add(this.layoutControl3);
            this.groupControl1.Controls.Add(this.groupControl9);
            this.groupControl1.Controls.Add(this.groupControl3);
            this.groupControl1.Controls.Add(this.layoutControl2);
            this.groupControl1.Controls.Add(this.layoutControl1);
            this.groupControl1.Location = new System.Drawing.Point(8, 6);
            this.groupControl1.Name = "groupControl1";
            this.groupControl1.Size = new System.Drawing.Size(541, 629);
            this.groupControl1.TabIndex = 0;
            // 
            // ExcluirIncluircheckEdit
            // 
            this.ExcluirIncluircheckEdit.Location = new System.Drawing.Point(11, 96);
            this.ExcluirIncluircheckEdit.MenuManager = this.RibbonControl;
            this.ExcluirIncluircheckEdit.Name = "ExcluirIncluircheckEdit";
            this.ExcluirIncluircheckEdit.Properties.Caption = "Excluir/Incluir Proveedores";
            this.ExcluirIncluircheckEdit.Size = new System.Drawing.Size(166, 19);
            this.ExcluirIncluircheckEdit.TabIndex = 6;
            this.ExcluirIncluircheckEdit.CheckedChanged += new System.EventHandler(this.ExcluirIncluircheckEdit_CheckedChanged);
            // 
            // ObligatoriodgroupControl
            // 
            this.ObligatoriodgroupControl.Controls.Add(this.groupControlObligatoriosSAP);
            this.ObligatoriodgroupControl.Location = new System.Drawing.Point(10, 121);
            this.ObligatoriodgroupControl.Name = "ObligatoriodgroupControl";
            this.ObligatoriodgroupControl.Size = new System.Drawing.Size(518, 158);
            this.ObligatoriodgroupControl.TabIndex = 3;
            this.ObligatoriodgroupControl.Text = "Campos Obligatorios";
            // 
            // groupControlObligatoriosSAP
            // 
            this.groupControlObligatoriosSAP.Controls.Add(this.DoctoRegistroCheckEdit);
            this.groupControlObligatoriosSAP.Controls.Add(this.CompanyCodecheckEdit);
            this.groupControlObligatoriosSAP.Controls.Add(this.TipodeCambiocheckEdit);
            this.groupControlObligatoriosSAP.Controls.Add(this.ProfitCentercheckEdit);
            this.groupControlObligatoriosSAP.Controls.Add(this.UUIDFacturacheckEdit);
            this.groupControlObligatoriosSAP.Controls.Add(this.NumerodeProveedorcheckEdit);
            this.groupControlObligatoriosSAP.Controls.Add(this.MontoMNcheckEdit);
            this.groupControlObligatoriosSAP.Controls.Add(this.RFCProveedorcheckEdit);
            this.groupControlObligatoriosSAP.Controls.Add(this.MontoPagocheckEdit);
            this.groupControlObligatoriosSAP.Controls.Add(this.NombrecheckEdit);
            this.groupControlObligatoriosSAP.Controls.Add(this.MontoMLcheckEdit);
            this.groupControlObligatoriosSAP.Controls.Add(this.FechaRegistrocheckEdit);
            this.groupControlObligatoriosSAP.Controls.Add(this.DoctoPagocheckEdit);
            this.groupControlObligatoriosSAP.Controls.Add(this.MontocheckEdit);
            this.groupControlObligatoriosSAP.Controls.Add(this.FechaPagocheckEdit);
            this.groupControlObligatoriosSAP.Controls.Add(this.MonedacheckEdit);
            this.groupControlObligatoriosSAP.Controls.Add(this.FacturacheckEdit);
            this.groupControlObligatoriosSAP.Location = new System.Drawing.Point(16, 23);
            this.groupControlObligatoriosSAP.Name = "groupControlObligatoriosSAP";
            this.groupControlObligatoriosSAP.Size = new System.Drawing.Size(486, 129);
            this.groupControlObligatoriosSAP.TabIndex = 2;
            this.groupControlObligatoriosSAP.Text = "SAP";
            // 
            // DoctoRegistroCheckEdit
            // 
            this.DoctoRegistroCheckEdit.Location = new System.Drawing.Point(134, 25);
            this.DoctoRegistroCheckEdit.MenuManager = this.RibbonControl;
            this.DoctoRegistroCheckEdit.Name = "DoctoRegistroCheckEdit";
            this.DoctoRegistroCheckEdit.Properties.Caption = "Docto de Registro";
            this.DoctoRegistroCheckEdit.Size = new System.Drawing.Size(118, 19);
            this.DoctoRegistroCheckEdit.TabIndex = 5;
            // 
            // CompanyCodecheckEdit
            // 
            this.CompanyCodecheckEdit.Location = new System.Drawing.Point(12, 25);
            this.CompanyCodecheckEdit.MenuManager = this.RibbonControl;
            this.CompanyCodecheckEdit.Name = "CompanyCodecheckEdit";
            this.CompanyCodecheckEdit.Properties.Caption = "Compañía";
            this.CompanyCodecheckEdit.Size = new System.Drawing.Size(107, 19);
            this.CompanyCodecheckEdit.TabIndex = 0;
            // 
            // TipodeCambiocheckEdit
            // 
            this.TipodeCambiocheckEdit.Location = new System.Drawing.Point(389, 45);
            this.TipodeCambiocheckEdit.MenuManager = this.RibbonControl;
            this.TipodeCambiocheckEdit.Name = "TipodeCambiocheckEdit";
            this.TipodeCambiocheckEdit.Properties.Caption = "Tipo de Cambio";
            this.TipodeCambiocheckEdit.Size = new System.Drawing.Size(105, 19);
            this.TipodeCambiocheckEdit.TabIndex = 16;
            // 
            // ProfitCentercheckEdit
            // 
            this.ProfitCentercheckEdit.Location = new System.Drawing.Point(12, 45);
            this.ProfitCentercheckEdit.MenuManager = this.RibbonControl;
            this.ProfitCentercheckEdit.Name = "ProfitCentercheckEdit";
            this.ProfitCentercheckEdit.Properties.Caption = "Planta";
            this.ProfitCentercheckEdit.Size = new System.Drawing.Size(107, 19);
            this.ProfitCentercheckEdit.TabIndex = 1;
            // 
            // UUIDFacturacheckEdit
            // 
            this.UUIDFacturacheckEdit.Location = new System.Drawing.Point(263, 25);
            this.UUIDFacturacheckEdit.MenuManager = this.RibbonControl;
            this.UUIDFacturacheckEdit.Name = "UUIDFacturacheckEdit";
            this.UUIDFacturacheckEdit.Properties.Caption = "UUID";
            this.UUIDFacturacheckEdit.Size = new System.Drawing.Size(103, 19);
            this.UUIDFacturacheckEdit.TabIndex = 10;
            // 
            // NumerodeProveedorcheckEdit
            // 
            this.NumerodeProveedorcheckEdit.Location = new System.Drawing.Point(12, 65);
            this.NumerodeProveedorcheckEdit.MenuManager = this.RibbonControl;
            this.NumerodeProveedorcheckEdit.Name = "NumerodeProveedorcheckEdit";
            this.NumerodeProveedorcheckEdit.Properties.Caption = "No Proveedor";
            this.NumerodeProveedorcheckEdit.Size = new System.Drawing.Size(118, 19);
            this.NumerodeProveedorcheckEdit.TabIndex = 2;
            // 
            // MontoMNcheckEdit
            // 
            this.MontoMNcheckEdit.Location = new System.Drawing.Point(389, 25);
            this.MontoMNcheckEdit.MenuManager = this.RibbonControl;
            this.MontoMNcheckEdit.Name = "MontoMNcheckEdit";
            this.MontoMNcheckEdit.Properties.Caption = "Monto MN";
            this.MontoMNcheckEdit.Size = new System.Drawing.Size(75, 19);
            this.MontoMNcheckEdit.TabIndex = 15;
            // 
            // RFCProveedorcheckEdit
            // 
            this.RFCProveedorcheckEdit.Location = new System.Drawing.Point(12, 85);
            this.RFCProveedorcheckEdit.MenuManager = this.RibbonControl;
            this.RFCProveedorcheckEdit.Name = "RFCProveedorcheckEdit";
            this.RFCProveedorcheckEdit.Properties.Caption = "RFC Proveedor";
            this.RFCProveedorcheckEdit.Size = new System.Drawing.Size(107, 19);
            this.RFCProveedorcheckEdit.TabIndex = 3;
            // 
            // MontoPagocheckEdit
            // 
            this.MontoPagocheckEdit.Location = new System.Drawing.Point(263, 85);
            this.MontoPagocheckEdit.MenuManager = this.RibbonControl;
            this.MontoPagocheckEdit.Name = "MontoPagocheckEdit";
            this.MontoPagocheckEdit.Properties.Caption = "MontoPago (Factura)";
            this.MontoPagocheckEdit.Size = new System.Drawing.Size(75, 19);
            this.MontoPagocheckEdit.TabIndex = 13;
            // 
            // NombrecheckEdit
            // 
            this.NombrecheckEdit.Location = new System.Drawing.Point(12, 105);
            this.NombrecheckEdit.MenuManager = this.RibbonControl;
            this.NombrecheckEdit.Name = "NombrecheckEdit";
            this.NombrecheckEdit.Properties.Caption = "Nombre";
            this.NombrecheckEdit.Size = new System.Drawing.Size(118, 19);
            this.NombrecheckEdit.TabIndex = 4;
            // 
            // MontoMLcheckEdit
            // 
            this.MontoMLcheckEdit.Location = new System.Drawing.Point(134, 105);
            this.MontoMLcheckEdit.MenuManager = this.RibbonControl;
            this.MontoMLcheckEdit.Name = "MontoMLcheckEdit";
            this.MontoMLcheckEdit.Properties.Caption = "Monto en MN";
            this.MontoMLcheckEdit.Size = new System.Drawing.Size(89, 19);
            this.MontoMLcheckEdit.TabIndex = 9;
            // 
            // FechaRegistrocheckEdit
            // 
            this.FechaRegistrocheckEdit.Location = new System.Drawing.Point(134, 45);
            this.FechaRegistrocheckEdit.MenuManager = this.RibbonControl;
            this.FechaRegistrocheckEdit.Name = "FechaRegistrocheckEdit";
            this.FechaRegistrocheckEdit.Properties.Caption = "Fecha de Registro";
            this.FechaRegistrocheckEdit.Size = new System.Drawing.Size(118, 19);
            this.FechaRegistrocheckEdit.TabIndex = 6;
            // 
            // DoctoPagocheckEdit
            // 
            this.DoctoPagocheckEdit.Location = new System.Drawing.Point(263, 65);
            this.DoctoPagocheckEdit.MenuManager = this.RibbonControl;
            this.DoctoPagocheckEdit.Name = "DoctoPagocheckEdit";
            this.DoctoPagocheckEdit.Properties.Caption = "Docto de Pago (39)";
            this.DoctoPagocheckEdit.Size = new System.Drawing.Size(117, 19);
            this.DoctoPagocheckEdit.TabIndex = 12;
            // 
            // MontocheckEdit
            // 
            this.MontocheckEdit.Location = new System.Drawing.Point(134, 85);
            this.MontocheckEdit.MenuManager = this.RibbonControl;
            this.MontocheckEdit.Name = "MontocheckEdit";
            this.MontocheckEdit.Properties.Caption = "Monto";
            this.MontocheckEdit.Size = new System.Drawing.Size(75, 19);
            this.MontocheckEdit.TabIndex = 8;
            // 
            // FechaPagocheckEdit
            // 
            this.FechaPagocheckEdit.Location = new System.Drawing.Point(263, 45);
            this.FechaPagocheckEdit.MenuManager = this.RibbonControl;
            this.FechaPagocheckEdit.Name = "FechaPagocheckEdit";
            this.FechaPagocheckEdit.Properties.Caption = "Fecha de Pago";
            this.FechaPagocheckEdit.Size = new System.Drawing.Size(112, 19);
            this.FechaPagocheckEdit.TabIndex = 11;
            // 
            // MonedacheckEdit
            // 
            this.MonedacheckEdit.Location = new System.Drawing.Point(263, 105);
            this.MonedacheckEdit.MenuManager = this.RibbonControl;
            this.MonedacheckEdit.Name = "MonedacheckEdit";
            this.MonedacheckEdit.Properties.Caption = "Moneda";
            this.MonedacheckEdit.Size = new System.Drawing.Size(75, 19);
            this.MonedacheckEdit.TabIndex = 14;
            // 
            // FacturacheckEdit
            // 
            this.FacturacheckEdit.Location = new System.Drawing.Point(134, 65);
            this.FacturacheckEdit.MenuManager = this.RibbonControl;
            this.FacturacheckEdit.Name = "FacturacheckEdit";
            this.FacturacheckEdit.Properties.Caption = "Factura";
            this.FacturacheckEdit.Size = new System.Drawing.Size(108, 19);
            this.FacturacheckEdit.TabIndex = 7;
            // 
            // layoutControl3
            // 
            this.layoutControl3.BackColor = System.Drawing.Color.Transparent;
            this.layoutControl3.Location = new System.Drawing.Point(269, 56);
            this.layoutControl3.Name = "layoutControl3";
            this.layoutControl3.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl3.Root = this.layoutControlGroup3;
            this.layoutControl3.Size = new System.Drawing.Size(275, 44);
            this.layoutControl3.TabIndex = 2;
            this.layoutControl3.Text = "Company Code";
            // 
            // layoutControlGroup3
            // 
            this.layoutControlGroup3.AppearanceGroup.BackColor = System.Drawing.Color.Transparent;
            this.layoutControlGroup3.AppearanceGroup.BackColor2 = System.Drawing.Color.Transparent;
            this.layoutControlGroup3.AppearanceGroup.Options.UseBackColor = true;
            this.layoutControlGroup3.AppearanceItemCaption.BackColor = System.Drawing.Color.Transparent;
            this.layoutControlGroup3.AppearanceItemCaption.BackColor2 = System.Drawing.Color.Transparent;
            this.layoutControlGroup3.AppearanceItemCaption.Options.UseBackColor = true;
            this.layoutControlGroup3.CustomizationFormText = "layoutControlGroup3";
            this.layoutControlGroup3.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup3.GroupBordersVisible = false;
            this.layoutControlGroup3.Name = "layoutControlGroup3";
            this.layoutControlGroup3.Size = new System.Drawing.Size(275, 44);
            this.layoutControlGroup3.TextVisible = false;
            // 
            // groupControl9
            // 
            this.groupControl9.Controls.Add(this.GenerarSimpleButton);
            this.groupControl9.Controls.Add(this.DetallescheckEdit);
            this.groupControl9.Location = new System.Drawing.Point(10, 545);
            this.groupControl9.Name = "groupControl9";
            this.groupControl9.Size = new System.Drawing.Size(518, 78);
            this.groupControl9.TabIndex = 5;
            this.groupControl9.Text = "Opciones de Ver Reporte";
            // 
            // GenerarSimpleButton
            // 
            this.GenerarSimpleButton.Location = new System.Drawing.Point(398, 24);
            this.GenerarSimpleButton.Name = "GenerarSimpleButton";
            this.GenerarSimpleButton.Size = new System.Drawing.Size(109, 46);
            this.GenerarSimpleButton.TabIndex = 1;
            this.GenerarSimpleButton.Text = "Generar Reporte";
            this.GenerarSimpleButton.Click += new System.EventHandler(this.GenerarSimpleButton_Click);
            // 
            // DetallescheckEdit
            // 
            this.DetallescheckEdit.EditValue = false;
            this.DetallescheckEdit.Location = new System.Drawing.Point(12, 24);
            this.DetallescheckEdit.MenuManager = this.RibbonControl;
            this.DetallescheckEdit.Name = "DetallescheckEdit";
            this.DetallescheckEdit.Properties.Appearance.BackColor = System.Drawing.Color.FromArgb(235, 236, 239);
            this.DetallescheckEdit.Properties.Appearance.Options.UseBackColor = true;
            this.DetallescheckEdit.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.DetallescheckEdit.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(false, "Detalle Completo"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(true, "Agrupado por Pagos/Notificaciones")});
            this.DetallescheckEdit.Size = new System.Drawing.Size(206, 49);
            this.DetallescheckEdit.TabIndex = 0;
            this.DetallescheckEdit.SelectedIndexChanged += new System.EventHandler(this.DetallescheckEdit_SelectedIndexChanged);
            // 
            // groupControl3
            // 
            this.groupControl3.Controls.Add(this.TodoscheckEdit);
            this.groupControl3.Controls.Add(this.ContactosgroupControl);
            this.groupControl3.Controls.Add(this.ProveedoresgroupControl);
            this.groupControl3.Controls.Add(this.SATgroupControl);
            this.groupControl3.Location = new System.Drawing.Point(10, 285);
            this.groupControl3.Name = "groupControl3";
            this.groupControl3.Size = new System.Drawing.Size(518, 255);
            this.groupControl3.TabIndex = 4;
            this.groupControl3.Text = "Campos Opcionales";
            // 
            // TodoscheckEdit
            // 
            this.TodoscheckEdit.Location = new System.Drawing.Point(9, 25);
            this.TodoscheckEdit.MenuManager = this.RibbonControl;
            this.TodoscheckEdit.Name = "TodoscheckEdit";
            this.TodoscheckEdit.Properties.Caption = "Marcar/Desmarcar Todos";
            this.TodoscheckEdit.Size = new System.Drawing.Size(149, 19);
            this.TodoscheckEdit.TabIndex = 0;
            this.TodoscheckEdit.CheckedChanged += new System.EventHandler(this.TodoscheckEdit_CheckedChanged);
            // 
            // ContactosgroupControl
            // 
            this.ContactosgroupControl.Controls.Add(this.CCCorreocheckEdit);
            this.ContactosgroupControl.Controls.Add(this.CCTel1checkEdit);
            this.ContactosgroupControl.Controls.Add(this.CCCompanyCodeCheckEdit);
            this.ContactosgroupControl.Controls.Add(this.CCNombreContactocheckEdit);
            this.ContactosgroupControl.Controls.Add(this.CCPlantacheckEdit);
            this.ContactosgroupControl.Location = new System.Drawing.Point(391, 50);
            this.ContactosgroupControl.Name = "ContactosgroupControl";
            this.ContactosgroupControl.Size = new System.Drawing.Size(117, 200);
            this.ContactosgroupControl.TabIndex = 5;
            this.ContactosgroupControl.Text = "Directorio";
            // 
            // CCCorreocheckEdit
            // 
            this.CCCorreocheckEdit.Location = new System.Drawing.Point(5, 105);
            this.CCCorreocheckEdit.MenuManager = this.RibbonControl;
            this.CCCorreocheckEdit.Name = "CCCorreocheckEdit";
            this.CCCorreocheckEdit.Properties.Caption = "Correo";
            this.CCCorreocheckEdit.Size = new System.Drawing.Size(111, 19);
            this.CCCorreocheckEdit.TabIndex = 6;
            // 
            // CCTel1checkEdit
            // 
            this.CCTel1checkEdit.Location = new System.Drawing.Point(5, 85);
            this.CCTel1checkEdit.MenuManager = this.RibbonControl;
            this.CCTel1checkEdit.Name = "CCTel1checkEdit";
            this.CCTel1checkEdit.Properties.Caption = "Teléfono";
            this.CCTel1checkEdit.Size = new System.Drawing.Size(87, 19);
            this.CCTel1checkEdit.TabIndex = 5;
            // 
            // CCCompanyCodeCheckEdit
            // 
            this.CCCompanyCodeCheckEdit.Location = new System.Drawing.Point(5, 25);
            this.CCCompanyCodeCheckEdit.MenuManager = this.RibbonControl;
            this.CCCompanyCodeCheckEdit.Name = "CCCompanyCodeCheckEdit";
            this.CCCompanyCodeCheckEdit.Properties.Caption = "Compañia";
            this.CCCompanyCodeCheckEdit.Size = new System.Drawing.Size(110, 19);
            this.CCCompanyCodeCheckEdit.TabIndex = 1;
            // 
            // CCNombreContactocheckEdit
            // 
            this.CCNombreContactocheckEdit.Location = new System.Drawing.Point(5, 65);
            this.CCNombreContactocheckEdit.MenuManager = this.RibbonControl;
            this.CCNombreContactocheckEdit.Name = "CCNombreContactocheckEdit";
            this.CCNombreContactocheckEdit.Properties.Caption = "Nombre Contacto";
            this.CCNombreContactocheckEdit.Size = new System.Drawing.Size(108, 19);
            this.CCNombreContactocheckEdit.TabIndex = 4;
            // 
            // CCPlantacheckEdit
            // 
            this.CCPlantacheckEdit.Location = new System.Drawing.Point(5, 45);
            this.CCPlantacheckEdit.MenuManager = this.RibbonControl;
            this.CCPlantacheckEdit.Name = "CCPlantacheckEdit";
            this.CCPlantacheckEdit.Properties.Caption = "Planta";
            this.CCPlantacheckEdit.Size = new System.Drawing.Size(75, 19);
            this.CCPlantacheckEdit.TabIndex = 3;
            // 
            // ProveedoresgroupControl
            // 
            this.ProveedoresgroupControl.Controls.Add(this.PVCorreocheckEdit);
            this.ProveedoresgroupControl.Controls.Add(this.PVTelefono1CheckEdit);
            this.ProveedoresgroupControl.Controls.Add(this.PVNumeroVendorcheckEdit);
            this.ProveedoresgroupControl.Controls.Add(this.PVNombreProveedorCheckEdit);
            this.ProveedoresgroupControl.Location = new System.Drawing.Point(240, 50);
            this.ProveedoresgroupControl.Name = "ProveedoresgroupControl";
            this.ProveedoresgroupControl.Size = new System.Drawing.Size(143, 200);
            this.ProveedoresgroupControl.TabIndex = 4;
            this.ProveedoresgroupControl.Text = "Catálogo Proveedores";
            // 
            // PVCorreocheckEdit
            // 
            this.PVCorreocheckEdit.Location = new System.Drawing.Point(5, 85);
            this.PVCorreocheckEdit.MenuManager = this.RibbonControl;
            this.PVCorreocheckEdit.Name = "PVCorreocheckEdit";
            this.PVCorreocheckEdit.Properties.Caption = "Correo";
            this.PVCorreocheckEdit.Size = new System.Drawing.Size(123, 19);
            this.PVCorreocheckEdit.TabIndex = 11;
            // 
            // PVTelefono1CheckEdit
            // 
            this.PVTelefono1CheckEdit.Location = new System.Drawing.Point(5, 65);
            this.PVTelefono1CheckEdit.MenuManager = this.RibbonControl;
            this.PVTelefono1CheckEdit.Name = "PVTelefono1CheckEdit";
            this.PVTelefono1CheckEdit.Properties.Caption = "Teléfono";
            this.PVTelefono1CheckEdit.Size = new System.Drawing.Size(85, 19);
            this.PVTelefono1CheckEdit.TabIndex = 9;
            // 
            // PVNumeroVendorcheckEdit
            // 
            this.PVNumeroVendorcheckEdit.Location = new System.Drawing.Point(5, 25);
            this.PVNumeroVendorcheckEdit.MenuManager = this.RibbonControl;
            this.PVNumeroVendorcheckEdit.Name = "PVNumeroVendorcheckEdit";
            this.PVNumeroVendorcheckEdit.Properties.Caption = "Número Proveedor";
            this.PVNumeroVendorcheckEdit.Size = new System.Drawing.Size(116, 19);
            this.PVNumeroVendorcheckEdit.TabIndex = 0;
            // 
            // PVNombreProveedorCheckEdit
            // 
            this.PVNombreProveedorCheckEdit.Location = new System.Drawing.Point(5, 45);
            this.PVNombreProveedorCheckEdit.MenuManager = this.RibbonControl;
            this.PVNombreProveedorCheckEdit.Name = "PVNombreProveedorCheckEdit";
            this.PVNombreProveedorCheckEdit.Properties.Caption = "Nombre Proveedor";
            this.PVNombreProveedorCheckEdit.Size = new System.Drawing.Size(116, 19);
            this.PVNombreProveedorCheckEdit.TabIndex = 2;
            // 
            // SATgroupControl
            // 
            this.SATgroupControl.Controls.Add(this.Dif_SAT);
            this.SATgroupControl.Controls.Add(this.TipoCambioSAT);
            this.SATgroupControl.Controls.Add(this.MontoFactura);
            this.SATgroupControl.Controls.Add(this.NodosPago);
            this.SATgroupControl.Controls.Add(this.Dif_Pago);
            this.SATgroupControl.Controls.Add(this.Dif_Factura);
            this.SATgroupControl.Controls.Add(this.SATReferenciacheckEdit);
            this.SATgroupControl.Controls.Add(this.SATUUIDFacturacheckEdit);
            this.SATgroupControl.Controls.Add(this.SATMontocheckEdit);
            this.SATgroupControl.Controls.Add(this.SATMonedacheckEdit);
            this.SATgroupControl.Controls.Add(this.SATRFCReceptorcheckEdit);
            this.SATgroupControl.Controls.Add(this.SATNombreEmisorcheckEdit);
            this.SATgroupControl.Controls.Add(this.SATRFCEmisorcheckEdit);
            this.SATgroupControl.Controls.Add(this.SATFechaEmisorcheckEdit);
            this.SATgroupControl.Controls.Add(this.SATEmitidocheckEdit);
            this.SATgroupControl.Controls.Add(this.SATUUIDComplcheckEdit);
            this.SATgroupControl.Controls.Add(this.SATFolioFacturacheckEdit);
            this.SATgroupControl.Location = new System.Drawing.Point(11, 50);
            this.SATgroupControl.Name = "SATgroupControl";
            this.SATgroupControl.Size = new System.Drawing.Size(223, 200);
            this.SATgroupControl.TabIndex = 3;
            this.SATgroupControl.Text = "SAT";
            // 
            // MontoFactura
            // 
            this.MontoFactura.Location = new System.Drawing.Point(122, 117);
            this.MontoFactura.MenuManager = this.RibbonControl;
            this.MontoFactura.Name = "MontoFactura";
            this.MontoFactura.Properties.Caption = "MontoFactura";
            this.MontoFactura.Size = new System.Drawing.Size(96, 19);
            this.MontoFactura.TabIndex = 16;
            // 
            // NodosPago
            // 
            this.NodosPago.Location = new System.Drawing.Point(122, 98);
            this.NodosPago.MenuManager = this.RibbonControl;
            this.NodosPago.Name = "NodosPago";
            this.NodosPago.Properties.Caption = "NodosPago";
            this.NodosPago.Size = new System.Drawing.Size(75, 19);
            this.NodosPago.TabIndex = 15;
            // 
            // Dif_Pago
            // 
            this.Dif_Pago.Location = new System.Drawing.Point(122, 43);
            this.Dif_Pago.MenuManager = this.RibbonControl;
            this.Dif_Pago.Name = "Dif_Pago";
            this.Dif_Pago.Properties.Caption = "Dif_Pago";
            this.Dif_Pago.Size = new System.Drawing.Size(75, 19);
            this.Dif_Pago.TabIndex = 14;
            // 
            // Dif_Factura
            // 
            this.Dif_Factura.Location = new System.Drawing.Point(122, 25);
            this.Dif_Factura.MenuManager = this.RibbonControl;
            this.Dif_Factura.Name = "Dif_Factura";
            this.Dif_Factura.Properties.Caption = "Dif_Factura";
            this.Dif_Factura.Size = new System.Drawing.Size(92, 19);
            this.Dif_Factura.TabIndex = 13;
            // 
            // SATReferenciacheckEdit
            // 
            this.SATReferenciacheckEdit.Location = new System.Drawing.Point(122, 79);
            this.SATReferenciacheckEdit.Name = "SATReferenciacheckEdit";
            this.SATReferenciacheckEdit.Properties.Caption = "Referencia";
            this.SATReferenciacheckEdit.Size = new System.Drawing.Size(93, 19);
            this.SATReferenciacheckEdit.TabIndex = 10;
            // 
            // SATUUIDFacturacheckEdit
            // 
            this.SATUUIDFacturacheckEdit.Location = new System.Drawing.Point(122, 61);
            this.SATUUIDFacturacheckEdit.MenuManager = this.RibbonControl;
            this.SATUUIDFacturacheckEdit.Name = "SATUUIDFacturacheckEdit";
            this.SATUUIDFacturacheckEdit.Properties.Caption = "UUID/Factura";
            this.SATUUIDFacturacheckEdit.Size = new System.Drawing.Size(93, 19);
            this.SATUUIDFacturacheckEdit.TabIndex = 9;
            // 
            // SATMontocheckEdit
            // 
            this.SATMontocheckEdit.Location = new System.Drawing.Point(5, 173);
            this.SATMontocheckEdit.MenuManager = this.RibbonControl;
            this.SATMontocheckEdit.Name = "SATMontocheckEdit";
            this.SATMontocheckEdit.Properties.Caption = "Monto";
            this.SATMontocheckEdit.Size = new System.Drawing.Size(75, 19);
            this.SATMontocheckEdit.TabIndex = 8;
            // 
            // SATMonedacheckEdit
            // 
            this.SATMonedacheckEdit.Location = new System.Drawing.Point(5, 154);
            this.SATMonedacheckEdit.MenuManager = this.RibbonControl;
            this.SATMonedacheckEdit.Name = "SATMonedacheckEdit";
            this.SATMonedacheckEdit.Properties.Caption = "Moneda";
            this.SATMonedacheckEdit.Size = new System.Drawing.Size(75, 19);
            this.SATMonedacheckEdit.TabIndex = 7;
            // 
            // SATRFCReceptorcheckEdit
            // 
            this.SATRFCReceptorcheckEdit.Location = new System.Drawing.Point(5, 136);
            this.SATRFCReceptorcheckEdit.MenuManager = this.RibbonControl;
            this.SATRFCReceptorcheckEdit.Name = "SATRFCReceptorcheckEdit";
            this.SATRFCReceptorcheckEdit.Properties.Caption = "RFC Receptor";
            this.SATRFCReceptorcheckEdit.Size = new System.Drawing.Size(93, 19);
            this.SATRFCReceptorcheckEdit.TabIndex = 6;
            // 
            // SATNombreEmisorcheckEdit
            // 
            this.SATNombreEmisorcheckEdit.Location = new System.Drawing.Point(5, 117);
            this.SATNombreEmisorcheckEdit.MenuManager = this.RibbonControl;
            this.SATNombreEmisorcheckEdit.Name = "SATNombreEmisorcheckEdit";
            this.SATNombreEmisorcheckEdit.Properties.Caption = "Nombre Emisor";
            this.SATNombreEmisorcheckEdit.Size = new System.Drawing.Size(102, 19);
            this.SATNombreEmisorcheckEdit.TabIndex = 5;
            // 
            // SATRFCEmisorcheckEdit
            // 
            this.SATRFCEmisorcheckEdit.Location = new System.Drawing.Point(5, 98);
            this.SATRFCEmisorcheckEdit.MenuManager = this.RibbonControl;
            this.SATRFCEmisorcheckEdit.Name = "SATRFCEmisorcheckEdit";
            this.SATRFCEmisorcheckEdit.Properties.Caption = "RFC Emisor";
            this.SATRFCEmisorcheckEdit.Size = new System.Drawing.Size(75, 19);
            this.SATRFCEmisorcheckEdit.TabIndex = 4;
            // 
            // SATFechaEmisorcheckEdit
            // 
            this.SATFechaEmisorcheckEdit.Location = new System.Drawing.Point(5, 79);
            this.SATFechaEmisorcheckEdit.MenuManager = this.RibbonControl;
            this.SATFechaEmisorcheckEdit.Name = "SATFechaEmisorcheckEdit";
            this.SATFechaEmisorcheckEdit.Properties.Caption = "Fecha Emisor";
            this.SATFechaEmisorcheckEdit.Size = new System.Drawing.Size(93, 19);
            this.SATFechaEmisorcheckEdit.TabIndex = 3;
            // 
            // SATEmitidocheckEdit
            // 
            this.SATEmitidocheckEdit.Location = new System.Drawing.Point(5, 61);
            this.SATEmitidocheckEdit.MenuManager = this.RibbonControl;
            this.SATEmitidocheckEdit.Name = "SATEmitidocheckEdit";
            this.SATEmitidocheckEdit.Properties.Caption = "Emitido";
            this.SATEmitidocheckEdit.Size = new System.Drawing.Size(75, 19);
            this.SATEmitidocheckEdit.TabIndex = 2;
            // 
            // SATUUIDComplcheckEdit
            // 
            this.SATUUIDComplcheckEdit.Location = new System.Drawing.Point(5, 43);
            this.SATUUIDComplcheckEdit.MenuManager = this.RibbonControl;
            this.SATUUIDComplcheckEdit.Name = "SATUUIDComplcheckEdit";
            this.SATUUIDComplcheckEdit.Properties.Caption = "UUID/Compl";
            this.SATUUIDComplcheckEdit.Size = new System.Drawing.Size(102, 19);
            this.SATUUIDComplcheckEdit.TabIndex = 1;
            // 
            // SATFolioFacturacheckEdit
            // 
            this.SATFolioFacturacheckEdit.Location = new System.Drawing.Point(5, 25);
            this.SATFolioFacturacheckEdit.MenuManager = this.RibbonControl;
            this.SATFolioFacturacheckEdit.Name = "SATFolioFacturacheckEdit";
            this.SATFolioFacturacheckEdit.Properties.Caption = "Factura";
            this.SATFolioFacturacheckEdit.Size = new System.Drawing.Size(111, 19);
            this.SATFolioFacturacheckEdit.TabIndex = 0;
            // 
            // layoutControl2
            // 
            this.layoutControl2.Controls.Add(this.StatuscomboBoxEdit);
            this.layoutControl2.Location = new System.Drawing.Point(2, 55);
            this.layoutControl2.Name = "layoutControl2";
            this.layoutControl2.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(936, 294, 250, 350);
            this.layoutControl2.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl2.Root = this.layoutControlGroup2;
            this.layoutControl2.Size = new System.Drawing.Size(276, 46);
            this.layoutControl2.TabIndex = 1;
            this.layoutControl2.Text = "layoutControl2";
            // 
            // StatuscomboBoxEdit
            // 
            this.StatuscomboBoxEdit.EditValue = "";
            this.StatuscomboBoxEdit.Location = new System.Drawing.Point(96, 12);
            this.StatuscomboBoxEdit.MenuManager = this.RibbonControl;
            this.StatuscomboBoxEdit.Name = "StatuscomboBoxEdit";
            this.StatuscomboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.StatuscomboBoxEdit.Properties.Items.AddRange(new object[] {
            "Todos",
            "V",
            "R"});
            this.StatuscomboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.StatuscomboBoxEdit.Size = new System.Drawing.Size(168, 20);
            this.StatuscomboBoxEdit.StyleController = this.layoutControl2;
            this.StatuscomboBoxEdit.TabIndex = 0;
            this.StatuscomboBoxEdit.SelectedIndexChanged += new System.EventHandler(this.StatuscomboBoxEdit_SelectedIndexChanged);
            this.StatuscomboBoxEdit.DrawItem += new DevExpress.XtraEditors.ListBoxDrawItemEventHandler(this.StatuscomboBoxEdit_DrawItem_1);
            // 
            // layoutControlGroup2
            // 
            this.layoutControlGroup2.CustomizationFormText = "layoutControlGroup2";
            this.layoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup2.GroupBordersVisible = false;
            this.layoutControlGroup2.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem3});
            this.layoutControlGroup2.Name = "layoutControlGroup2";
            this.layoutControlGroup2.Size = new System.Drawing.Size(276, 46);
            this.layoutControlGroup2.TextVisible = false;
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.StatuscomboBoxEdit;
            this.layoutControlItem3.CustomizationFormText = "Status Validación";
            this.layoutControlItem3.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(256, 26);
            this.layoutControlItem3.Text = "Status Validación";
            this.layoutControlItem3.TextSize = new System.Drawing.Size(81, 13);
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.FHAFINdateEdit);
            this.layoutControl1.Controls.Add(this.FHAINIdateEdit);
            this.layoutControl1.Location = new System.Drawing.Point(3, 20);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(627, 288, 250, 350);
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(533, 45);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "Fecha Inicial";
            // 
            // FHAFINdateEdit
            // 
            this.FHAFINdateEdit.EditValue = null;
            this.FHAFINdateEdit.Location = new System.Drawing.Point(310, 12);
            this.FHAFINdateEdit.MenuManager = this.RibbonControl;
            this.FHAFINdateEdit.Name = "FHAFINdateEdit";
            this.FHAFINdateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FHAFINdateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.FHAFINdateEdit.Size = new System.Drawing.Size(211, 20);
            this.FHAFINdateEdit.StyleController = this.layoutControl1;
            this.FHAFINdateEdit.TabIndex = 1;
            // 
            // FHAINIdateEdit
            // 
            this.FHAINIdateEdit.EditValue = null;
            this.FHAINIdateEdit.Location = new System.Drawing.Point(95, 12);
            this.FHAINIdateEdit.MenuManager = this.RibbonControl;
            this.FHAINIdateEdit.Name = "FHAINIdateEdit";
            this.FHAINIdateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FHAINIdateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.FHAINIdateEdit.Size = new System.Drawing.Size(188, 20);
            this.FHAINIdateEdit.StyleController = this.layoutControl1;
            this.FHAINIdateEdit.TabIndex = 0;
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.CustomizationFormText = "layoutControlGroup1";
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1,
            this.layoutControlItem2});
            this.layoutControlGroup1.Name = "Root";
            this.layoutControlGroup1.Size = new System.Drawing.Size(533, 45);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.FHAINIdateEdit;
            this.layoutControlItem1.CustomizationFormText = "Fecha Inicio";
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(275, 25);
            this.layoutControlItem1.Text = "Fecha de Pago   ";
            this.layoutControlItem1.TextSize = new System.Drawing.Size(80, 13);
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.FHAFINdateEdit;
            this.layoutControlItem2.CustomizationFormText = "Fecha Fin";
            this.layoutControlItem2.Location = new System.Drawing.Point(275, 0);
            this.layoutControlItem2.MaxSize = new System.Drawing.Size(0, 24);
            this.layoutControlItem2.MinSize = new System.Drawing.Size(77, 24);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(238, 25);
            this.layoutControlItem2.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem2.Text = "  To";
            this.layoutControlItem2.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize;
            this.layoutControlItem2.TextSize = new System.Drawing.Size(18, 13);
            this.layoutControlItem2.TextToControlDistance = 5;
            // 
            // ProveedorgroupControl
            // 
            this.ProveedorgroupControl.Controls.Add(this.ValidarProveedores);
            this.ProveedorgroupControl.Location = new System.Drawing.Point(566, 7);
            this.ProveedorgroupControl.Name = "ProveedorgroupControl";
            this.ProveedorgroupControl.Size = new System.Drawing.Size(261, 563);
            this.ProveedorgroupControl.TabIndex = 1;
            this.ProveedorgroupControl.Text = "Incluir o Excluir Proveedores";
            // 
            // ValidarProveedores
            // 
            this.ValidarProveedores.Location = new System.Drawing.Point(5, 24);
            this.ValidarProveedores.Name = "ValidarProveedores";
            this.ValidarProveedores.SelectedTabPage = this.IncluirxtraTabPage;
            this.ValidarProveedores.Size = new System.Drawing.Size(251, 534);
            this.ValidarProveedores.TabIndex = 0;
            this.ValidarProveedores.TabPages.AddRange(new DevExpress.XtraTab.XtraTabPage[] {
            this.IncluirxtraTabPage,
            this.ExcluirxtraTabPage,
            this.IntervalosxtraTabPage});
            // 
            // IncluirxtraTabPage
            // 
            this.IncluirxtraTabPage.Controls.Add(this.IncluirgridControl);
            this.IncluirxtraTabPage.Controls.Add(this.VaciarInluirsimpleButton);
            this.IncluirxtraTabPage.Name = "IncluirxtraTabPage";
            this.IncluirxtraTabPage.Size = new System.Drawing.Size(245, 506);
            this.IncluirxtraTabPage.Text = "Incluir";
            // 
            // IncluirgridControl
            // 
            this.IncluirgridControl.Location = new System.Drawing.Point(3, 8);
            this.IncluirgridControl.MainView = this.IncluirgridView;
            this.IncluirgridControl.MenuManager = this.RibbonControl;
            this.IncluirgridControl.Name = "IncluirgridControl";
            this.IncluirgridControl.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemCheckEdit1});
            this.IncluirgridControl.Size = new System.Drawing.Size(239, 466);
            this.IncluirgridControl.TabIndex = 2;
            this.IncluirgridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.IncluirgridView});
            this.IncluirgridControl.ProcessGridKey += new System.Windows.Forms.KeyEventHandler(this.IncluirgridControl_ProcessGridKey);
            // 
            // IncluirgridView
            // 
            this.IncluirgridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.IncluirNumeroProveedor,
            this.IncluirEstatus});
            this.IncluirgridView.GridControl = this.IncluirgridControl;
            this.IncluirgridView.Name = "IncluirgridView";
            this.IncluirgridView.OptionsView.NewItemRowPosition = DevExpress.XtraGrid.Views.Grid.NewItemRowPosition.Top;
            // 
            // IncluirNumeroProveedor
            // 
            this.IncluirNumeroProveedor.Caption = "NumeroProveedor";
            this.IncluirNumeroProveedor.FieldName = "NumeroProveedor";
            this.IncluirNumeroProveedor.Name = "IncluirNumeroProveedor";
            this.IncluirNumeroProveedor.Visible = true;
            this.IncluirNumeroProveedor.VisibleIndex = 0;
            this.IncluirNumeroProveedor.Width = 152;
            // 
            // IncluirEstatus
            // 
            this.IncluirEstatus.Caption = "Estatus";
            this.IncluirEstatus.ColumnEdit = this.repositoryItemCheckEdit1;
            this.IncluirEstatus.FieldName = "Estatus";
            this.IncluirEstatus.Name = "IncluirEstatus";
            this.IncluirEstatus.OptionsColumn.AllowEdit = false;
            this.IncluirEstatus.Visible = true;
            this.IncluirEstatus.VisibleIndex = 1;
            this.IncluirEstatus.Width = 69;
            // 
            // repositoryItemCheckEdit1
            // 
            this.repositoryItemCheckEdit1.AutoHeight = false;
            this.repositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined;
            this.repositoryItemCheckEdit1.ImageOptions.ImageChecked = global::AuditaNET.Properties.Resources.Symbol_Check;
            this.repositoryItemCheckEdit1.ImageOptions.ImageUnchecked = global::AuditaNET.Properties.Resources.Symbol_Delete_12x12;
            this.repositoryItemCheckEdit1.Name = "repositoryItemCheckEdit1";
            // 
            // VaciarInluirsimpleButton
            // 
            this.VaciarInluirsimpleButton.Location = new System.Drawing.Point(3, 480);
            this.VaciarInluirsimpleButton.Name = "VaciarInluirsimpleButton";
            this.VaciarInluirsimpleButton.Size = new System.Drawing.Size(75, 23);
            this.VaciarInluirsimpleButton.TabIndex = 1;
            this.VaciarInluirsimpleButton.Text = "Vaciar Lista";
            this.VaciarInluirsimpleButton.Click += new System.EventHandler(this.VaciarInluirsimpleButton_Click);
            // 
            // ExcluirxtraTabPage
            // 
            this.ExcluirxtraTabPage.Controls.Add(this.VaciarListaExclusionsimpleButton);
            this.ExcluirxtraTabPage.Controls.Add(this.ExcluirgridControl);
            this.ExcluirxtraTabPage.Name = "ExcluirxtraTabPage";
            this.ExcluirxtraTabPage.Size = new System.Drawing.Size(245, 506);
            this.ExcluirxtraTabPage.Text = "Excluir";
            // 
            // VaciarListaExclusionsimpleButton
            // 
            this.VaciarListaExclusionsimpleButton.Location = new System.Drawing.Point(3, 480);
            this.VaciarListaExclusionsimpleButton.Name = "VaciarListaExclusionsimpleButton";
            this.VaciarListaExclusionsimpleButton.Size = new System.Drawing.Size(75, 23);
            this.VaciarListaExclusionsimpleButton.TabIndex = 2;
            this.VaciarListaExclusionsimpleButton.Text = "Vaciar Lista";
            this.VaciarListaExclusionsimpleButton.Click += new System.EventHandler(this.VaciarListaExclusionsimpleButton_Click);
            // 
            // ExcluirgridControl
            // 
            this.ExcluirgridControl.Location = new System.Drawing.Point(3, 8);
            this.ExcluirgridControl.MainView = this.ExcluirgridView;
            this.ExcluirgridControl.MenuManager = this.RibbonControl;
            this.ExcluirgridControl.Name = "ExcluirgridControl";
            this.ExcluirgridControl.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemCheckEdit2});
            this.ExcluirgridControl.Size = new System.Drawing.Size(239, 466);
            this.ExcluirgridControl.TabIndex = 0;
            this.ExcluirgridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.ExcluirgridView});
            this.ExcluirgridControl.ProcessGridKey += new System.Windows.Forms.KeyEventHandler(this.ExcluirgridControl_ProcessGridKey);
            // 
            // ExcluirgridView
            // 
            this.ExcluirgridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.ExluirNumeroProveedor,
            this.ExcluirEstatus});
            this.ExcluirgridView.GridControl = this.ExcluirgridControl;
            this.ExcluirgridView.Name = "ExcluirgridView";
            this.ExcluirgridView.OptionsNavigation.AutoFocusNewRow = true;
            this.ExcluirgridView.OptionsView.NewItemRowPosition = DevExpress.XtraGrid.Views.Grid.NewItemRowPosition.Top;
            // 
            // ExluirNumeroProveedor
            // 
            this.ExluirNumeroProveedor.Caption = "NumeroProveedor";
            this.ExluirNumeroProveedor.FieldName = "NumeroProveedor";
            this.ExluirNumeroProveedor.Name = "ExluirNumeroProveedor";
            this.ExluirNumeroProveedor.Visible = true;
            this.ExluirNumeroProveedor.VisibleIndex = 0;
            this.ExluirNumeroProveedor.Width = 146;
            // 
            // ExcluirEstatus
            // 
            this.ExcluirEstatus.Caption = "Criterio valido";
            this.ExcluirEstatus.ColumnEdit = this.repositoryItemCheckEdit2;
            this.ExcluirEstatus.FieldName = "Estatus";
            this.ExcluirEstatus.Name = "ExcluirEstatus";
            this.ExcluirEstatus.OptionsColumn.AllowEdit = false;
            this.ExcluirEstatus.Visible = true;
            this.ExcluirEstatus.VisibleIndex = 1;
            // 
            // repositoryItemCheckEdit2
            // 
            this.repositoryItemCheckEdit2.AutoHeight = false;
            this.repositoryItemCheckEdit2.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined;
            this.repositoryItemCheckEdit2.ImageOptions.ImageChecked = global::AuditaNET.Properties.Resources.Symbol_Check;
            this.repositoryItemCheckEdit2.ImageOptions.ImageUnchecked = global::AuditaNET.Properties.Resources.Symbol_Delete_12x12;
            this.repositoryItemCheckEdit2.Name = "repositoryItemCheckEdit2";
            // 
            // IntervalosxtraTabPage
            // 
            this.IntervalosxtraTabPage.Controls.Add(this.FintextEdit);
            this.IntervalosxtraTabPage.Controls.Add(this.labelControl2);
            this.IntervalosxtraTabPage.Controls.Add(this.IniciotextEdit);
            this.IntervalosxtraTabPage.Controls.Add(this.labelControl1);
            this.IntervalosxtraTabPage.Name = "IntervalosxtraTabPage";
            this.IntervalosxtraTabPage.Size = new System.Drawing.Size(245, 506);
            this.IntervalosxtraTabPage.Text = "Intervalos";
            // 
            // FintextEdit
            // 
            this.FintextEdit.Location = new System.Drawing.Point(46, 48);
            this.FintextEdit.MenuManager = this.RibbonControl;
            this.FintextEdit.Name = "FintextEdit";
            this.FintextEdit.Size = new System.Drawing.Size(162, 20);
            this.FintextEdit.TabIndex = 3;
            this.FintextEdit.TextChanged += new System.EventHandler(this.FintextEdit_TextChanged);
            // 
            // labelControl2
            // 
            this.labelControl2.Location = new System.Drawing.Point(14, 48);
            this.labelControl2.Name = "labelControl2";
            this.labelControl2.Size = new System.Drawing.Size(18, 13);
            this.labelControl2.TabIndex = 2;
            this.labelControl2.Text = "Fin:";
            // 
            // IniciotextEdit
            // 
            this.IniciotextEdit.Location = new System.Drawing.Point(46, 22);
            this.IniciotextEdit.MenuManager = this.RibbonControl;
            this.IniciotextEdit.Name = "IniciotextEdit";
            this.IniciotextEdit.Size = new System.Drawing.Size(162, 20);
            this.IniciotextEdit.TabIndex = 1;
            this.IniciotextEdit.TextChanged += new System.EventHandler(this.IniciotextEdit_TextChanged);
            // 
            // labelControl1
            // 
            this.labelControl1.Location = new System.Drawing.Point(14, 23);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(25, 13);
            this.labelControl1.TabIndex = 0;
            this.labelControl1.Text = "Inicio";
            // 
            // TipoCambioSAT
            // 
            this.TipoCambioSAT.Location = new System.Drawing.Point(121, 136);
            this.TipoCambioSAT.MenuManager = this.RibbonControl;
            this.TipoCambioSAT.Name = "TipoCambioSAT";
            this.TipoCambioSAT.Properties.Caption = "TipoCambioSAT";
            this.TipoCambioSAT.Size = new System.Drawing.Size(97, 19);
            this.TipoCambioSAT.TabIndex = 17;
            // 
            // Dif_SAT
            // 
            this.Dif_SAT.Location = new System.Drawing.Point(122, 154);
            this.Dif_SAT.MenuManager = this.RibbonControl;
            this.Dif_SAT.Name = "Dif_SAT";
            this.Dif_SAT.Properties.Caption = "Dif_MontoSAT";
            this.Dif_SAT.Size = new System.Drawing.Size(96, 19);
            this.Dif_SAT.TabIndex = 18;
            // 
            // xANP100016
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(556, 720);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "xANP100016";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Filtros Reporte Pagos SAP vs SAT";
            this.Load += new System.EventHandler(this.xANP100016_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).EndInit();
            this.groupControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ExcluirIncluircheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ObligatoriodgroupControl)).EndInit();
            this.ObligatoriodgroupControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.groupControlObligatoriosSAP)).EndInit();
            this.groupControlObligatoriosSAP.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.DoctoRegistroCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.CompanyCodecheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipodeCambiocheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProfitCentercheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.UUIDFacturacheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.NumerodeProveedorcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MontoMNcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RFCProveedorcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MontoPagocheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.NombrecheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MontoMLcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FechaRegistrocheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DoctoPagocheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MontocheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FechaPagocheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonedacheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FacturacheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl9)).EndInit();
            this.groupControl9.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.DetallescheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl3)).EndInit();
            this.groupControl3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.TodoscheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ContactosgroupControl)).EndInit();
            this.ContactosgroupControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.CCCorreocheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.CCTel1checkEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.CCCompanyCodeCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.CCNombreContactocheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.CCPlantacheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProveedoresgroupControl)).EndInit();
            this.ProveedoresgroupControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.PVCorreocheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PVTelefono1CheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PVNumeroVendorcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PVNombreProveedorCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATgroupControl)).EndInit();
            this.SATgroupControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.MontoFactura.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.NodosPago.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Dif_Pago.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Dif_Factura.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATReferenciacheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATUUIDFacturacheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATMontocheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATMonedacheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATRFCReceptorcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATNombreEmisorcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATRFCEmisorcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATFechaEmisorcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATEmitidocheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATUUIDComplcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SATFolioFacturacheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl2)).EndInit();
            this.layoutControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.StatuscomboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.FHAFINdateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FHAFINdateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FHAINIdateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FHAINIdateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProveedorgroupControl)).EndInit();
            this.ProveedorgroupControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ValidarProveedores)).EndInit();
            this.ValidarProveedores.ResumeLayout(false);
            this.IncluirxtraTabPage.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.IncluirgridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.IncluirgridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).EndInit();
            this.ExcluirxtraTabPage.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ExcluirgridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ExcluirgridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).EndInit();
            this.IntervalosxtraTabPage.ResumeLayout(false);
            this.IntervalosxtraTabPage.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.FintextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.IniciotextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoCambioSAT.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Dif_SAT.Properties)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private DevExpress.XtraEditors.GroupControl groupControl1;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraEditors.DateEdit FHAFINdateEdit;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraEditors.DateEdit FHAINIdateEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraLayout.LayoutControl layoutControl2;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraEditors.ComboBoxEdit StatuscomboBoxEdit;
        private DevExpress.XtraEditors.GroupControl ObligatoriodgroupControl;
        private DevExpress.XtraEditors.CheckEdit MontoPagocheckEdit;
        private DevExpress.XtraEditors.CheckEdit DoctoPagocheckEdit;
        private DevExpress.XtraEditors.CheckEdit FechaPagocheckEdit;
        private DevExpress.XtraEditors.CheckEdit FacturacheckEdit;
        private DevExpress.XtraEditors.CheckEdit MonedacheckEdit;
        private DevExpress.XtraEditors.CheckEdit MontocheckEdit;
        private DevExpress.XtraEditors.CheckEdit FechaRegistrocheckEdit;
        private DevExpress.XtraEditors.CheckEdit NombrecheckEdit;
        private DevExpress.XtraEditors.CheckEdit RFCProveedorcheckEdit;
        private DevExpress.XtraEditors.CheckEdit NumerodeProveedorcheckEdit;
        private DevExpress.XtraEditors.CheckEdit ProfitCentercheckEdit;
        private DevExpress.XtraEditors.CheckEdit CompanyCodecheckEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraEditors.GroupControl groupControl3;
        private DevExpress.XtraEditors.CheckEdit TipodeCambiocheckEdit;
        private DevExpress.XtraEditors.CheckEdit MontoMNcheckEdit;
        private DevExpress.XtraEditors.CheckEdit MontoMLcheckEdit;
        private DevExpress.XtraEditors.GroupControl ContactosgroupControl;
        private DevExpress.XtraEditors.GroupControl ProveedoresgroupControl;
        private DevExpress.XtraEditors.GroupControl SATgroupControl;
        private DevExpress.XtraEditors.CheckEdit SATUUIDFacturacheckEdit;
        private DevExpress.XtraEditors.CheckEdit SATMontocheckEdit;
        private DevExpress.XtraEditors.CheckEdit SATMonedacheckEdit;
        private DevExpress.XtraEditors.CheckEdit SATRFCReceptorcheckEdit;
        private DevExpress.XtraEditors.CheckEdit SATNombreEmisorcheckEdit;
        private DevExpress.XtraEditors.CheckEdit SATRFCEmisorcheckEdit;
        private DevExpress.XtraEditors.CheckEdit SATFechaEmisorcheckEdit;
        private DevExpress.XtraEditors.CheckEdit SATEmitidocheckEdit;
        private DevExpress.XtraEditors.CheckEdit SATUUIDComplcheckEdit;
        private DevExpress.XtraEditors.CheckEdit SATFolioFacturacheckEdit;
        private DevExpress.XtraEditors.CheckEdit CCTel1checkEdit;
        private DevExpress.XtraEditors.CheckEdit CCNombreContactocheckEdit;
        private DevExpress.XtraEditors.CheckEdit CCPlantacheckEdit;
        private DevExpress.XtraEditors.CheckEdit PVCorreocheckEdit;
        private DevExpress.XtraEditors.CheckEdit PVTelefono1CheckEdit;
        private DevExpress.XtraEditors.CheckEdit PVNumeroVendorcheckEdit;
        private DevExpress.XtraEditors.GroupControl groupControl9;
        private DevExpress.XtraLayout.LayoutControl layoutControl3;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup3;
        private DevExpress.XtraEditors.SimpleButton GenerarSimpleButton;
        private DevExpress.XtraEditors.RadioGroup DetallescheckEdit;
        private DevExpress.XtraEditors.CheckEdit TodoscheckEdit;
        private DevExpress.XtraEditors.CheckEdit PVNombreProveedorCheckEdit;
        private DevExpress.XtraEditors.CheckEdit CCCompanyCodeCheckEdit;
        private DevExpress.XtraEditors.CheckEdit CCCorreocheckEdit;
        private DevExpress.XtraEditors.CheckEdit UUIDFacturacheckEdit;
        private DevExpress.XtraEditors.CheckEdit DoctoRegistroCheckEdit;
        private DevExpress.XtraEditors.CheckEdit SATReferenciacheckEdit;
        private DevExpress.XtraEditors.GroupControl ProveedorgroupControl;
        private DevExpress.XtraEditors.CheckEdit ExcluirIncluircheckEdit;
        private DevExpress.XtraTab.XtraTabControl ValidarProveedores;
        private DevExpress.XtraTab.XtraTabPage IncluirxtraTabPage;
        private DevExpress.XtraTab.XtraTabPage ExcluirxtraTabPage;
        private DevExpress.XtraGrid.GridControl ExcluirgridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView ExcluirgridView;
        private DevExpress.XtraGrid.Columns.GridColumn ExluirNumeroProveedor;
        private DevExpress.XtraGrid.Columns.GridColumn ExcluirEstatus;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit2;
        private DevExpress.XtraEditors.SimpleButton VaciarInluirsimpleButton;
        private DevExpress.XtraEditors.SimpleButton VaciarListaExclusionsimpleButton;
        private DevExpress.XtraTab.XtraTabPage IntervalosxtraTabPage;
        private DevExpress.XtraEditors.TextEdit FintextEdit;
        private DevExpress.XtraEditors.LabelControl labelControl2;
        private DevExpress.XtraEditors.TextEdit IniciotextEdit;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        private DevExpress.XtraGrid.GridControl IncluirgridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView IncluirgridView;
        private DevExpress.XtraGrid.Columns.GridColumn IncluirNumeroProveedor;
        private DevExpress.XtraGrid.Columns.GridColumn IncluirEstatus;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit1;
        private DevExpress.XtraEditors.GroupControl groupControlObligatoriosSAP;
        private DevExpress.XtraEditors.CheckEdit MontoFactura;
        private DevExpress.XtraEditors.CheckEdit NodosPago;
        private DevExpress.XtraEditors.CheckEdit Dif_Pago;
        private DevExpress.XtraEditors.CheckEdit Dif_Factura;
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
        private DevExpress.XtraEditors.CheckEdit TipoCambioSAT;
        private DevExpress.XtraEditors.CheckEdit Dif_SAT;
    }
}
