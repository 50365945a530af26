namespace AuditaNET.Forms.SATWSProcess
{
    partial class xANC750010
    {

        private System.ComponentModel.IContainer components = null;
        private DevExpress.XtraEditors.GroupControl groupControl1;
        private DevExpress.XtraLayout.LayoutControl layoutControl2;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraEditors.ComboBoxEdit comboBoxEditTipoEjecucion;
        private DevExpress.XtraEditors.SpinEdit spinEditDiasAtras;
        private DevExpress.XtraEditors.SpinEdit spinEditDiasDespuesdelMes;
        private DevExpress.XtraEditors.SpinEdit spinEditAnioInicio;
        private DevExpress.XtraEditors.SpinEdit spinEditAnioFinal;
        private DevExpress.XtraEditors.SpinEdit spinEditAnio;
        private DevExpress.XtraEditors.SpinEdit spinEditMes;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroupEjecucion;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroupDiasHabiles;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem5;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem3;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroupDiasDespuesMes;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem8;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem4;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroupAnio;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem10;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem11;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem5;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroupAnioMes;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem13;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem14;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem6;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup4;
        private DevExpress.XtraEditors.SpinEdit textEdit2;
        private DevExpress.XtraEditors.SpinEdit textEdit1;
        private DevExpress.XtraEditors.SpinEdit spinEdit3;
        private DevExpress.XtraEditors.SpinEdit spinEdit2;
        private DevExpress.XtraEditors.SpinEdit spinEdit1;
        private DevExpress.XtraEditors.ComboBoxEdit comboBoxEdit4;
        private DevExpress.XtraEditors.ComboBoxEdit comboBoxEdit3;
        private DevExpress.XtraEditors.ComboBoxEdit comboBoxEdit2;
        private DevExpress.XtraEditors.ComboBoxEdit comboBoxEdit1;
        private DevExpress.XtraBars.BarButtonItem barButtonItem1;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraEditors.ComboBoxEdit comboBoxEditEmpresa;
        private DevExpress.XtraEditors.SpinEdit spinEditDiasHabiles;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem6;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem7;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem2;
        private DevExpress.XtraEditors.DateEdit dateEditFechaFinal;
        private DevExpress.XtraEditors.DateEdit dateEditFechaInicial;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC750010));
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
            DevExpress.Utils.ToolTipItem toolTipItem4 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem4 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem8 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip5 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem9 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem5 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem5 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem10 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip6 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem11 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem6 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem6 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem12 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip7 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem13 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem7 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.SuperToolTip superToolTip8 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem14 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem8 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem7 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem15 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip9 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem16 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem9 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem8 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem17 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip10 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem18 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem10 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem9 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem19 = new DevExpress.Utils.ToolTipTitleItem();
            groupControl1 = new DevExpress.XtraEditors.GroupControl();
            layoutControl2 = new DevExpress.XtraLayout.LayoutControl();
            dateEditFechaFinal = new DevExpress.XtraEditors.DateEdit();
            dateEditFechaInicial = new DevExpress.XtraEditors.DateEdit();
            comboBoxEditTipoEjecucion = new DevExpress.XtraEditors.ComboBoxEdit();
            spinEditDiasAtras = new DevExpress.XtraEditors.SpinEdit();
            spinEditDiasDespuesdelMes = new DevExpress.XtraEditors.SpinEdit();
            spinEditAnioInicio = new DevExpress.XtraEditors.SpinEdit();
            spinEditAnioFinal = new DevExpress.XtraEditors.SpinEdit();
            spinEditAnio = new DevExpress.XtraEditors.SpinEdit();
            spinEditMes = new DevExpress.XtraEditors.SpinEdit();
            comboBoxEditEmpresa = new DevExpress.XtraEditors.ComboBoxEdit();
            spinEditDiasHabiles = new DevExpress.XtraEditors.SpinEdit();
            layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            layoutControlGroupEjecucion = new DevExpress.XtraLayout.LayoutControlGroup();
            layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlItem6 = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlItem7 = new DevExpress.XtraLayout.LayoutControlItem();
            emptySpaceItem2 = new DevExpress.XtraLayout.EmptySpaceItem();
            layoutControlGroupDiasHabiles = new DevExpress.XtraLayout.LayoutControlGroup();
            layoutControlItem5 = new DevExpress.XtraLayout.LayoutControlItem();
            emptySpaceItem3 = new DevExpress.XtraLayout.EmptySpaceItem();
            layoutControlGroupDiasDespuesMes = new DevExpress.XtraLayout.LayoutControlGroup();
            layoutControlItem8 = new DevExpress.XtraLayout.LayoutControlItem();
            emptySpaceItem4 = new DevExpress.XtraLayout.EmptySpaceItem();
            layoutControlGroupAnio = new DevExpress.XtraLayout.LayoutControlGroup();
            layoutControlItem10 = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlItem11 = new DevExpress.XtraLayout.LayoutControlItem();
            emptySpaceItem5 = new DevExpress.XtraLayout.EmptySpaceItem();
            layoutControlGroupAnioMes = new DevExpress.XtraLayout.LayoutControlGroup();
            layoutControlItem13 = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlItem14 = new DevExpress.XtraLayout.LayoutControlItem();
            emptySpaceItem6 = new DevExpress.XtraLayout.EmptySpaceItem();
            layoutControlGroup2 = new DevExpress.XtraLayout.LayoutControlGroup();
            layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            emptySpaceItem1 = new DevExpress.XtraLayout.EmptySpaceItem();
            layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlGroup4 = new DevExpress.XtraLayout.LayoutControlGroup();
            textEdit2 = new DevExpress.XtraEditors.SpinEdit();
            textEdit1 = new DevExpress.XtraEditors.SpinEdit();
            spinEdit3 = new DevExpress.XtraEditors.SpinEdit();
            spinEdit2 = new DevExpress.XtraEditors.SpinEdit();
            spinEdit1 = new DevExpress.XtraEditors.SpinEdit();
            comboBoxEdit4 = new DevExpress.XtraEditors.ComboBoxEdit();
            comboBoxEdit3 = new DevExpress.XtraEditors.ComboBoxEdit();
            comboBoxEdit2 = new DevExpress.XtraEditors.ComboBoxEdit();
            comboBoxEdit1 = new DevExpress.XtraEditors.ComboBoxEdit();
            ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            barButtonItem1 = new DevExpress.XtraBars.BarButtonItem();
            ((System.ComponentModel.ISupportInitialize)RibbonControl).BeginInit();
            ((System.ComponentModel.ISupportInitialize)ClientPanel).BeginInit();
            ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)GeneralSmallImageCollection).BeginInit();
            ((System.ComponentModel.ISupportInitialize)RepositoryItemProgressBar1).BeginInit();
            ((System.ComponentModel.ISupportInitialize)groupControl1).BeginInit();
            groupControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)layoutControl2).BeginInit();
            layoutControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)dateEditFechaFinal.Properties.CalendarTimeProperties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)dateEditFechaFinal.Properties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)dateEditFechaInicial.Properties.CalendarTimeProperties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)dateEditFechaInicial.Properties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)comboBoxEditTipoEjecucion.Properties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)spinEditDiasAtras.Properties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)spinEditDiasDespuesdelMes.Properties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)spinEditAnioInicio.Properties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)spinEditAnioFinal.Properties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)spinEditAnio.Properties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)spinEditMes.Properties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)comboBoxEditEmpresa.Properties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)spinEditDiasHabiles.Properties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlGroup1).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlGroupEjecucion).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem3).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem6).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem7).BeginInit();
            ((System.ComponentModel.ISupportInitialize)emptySpaceItem2).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlGroupDiasHabiles).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem5).BeginInit();
            ((System.ComponentModel.ISupportInitialize)emptySpaceItem3).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlGroupDiasDespuesMes).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem8).BeginInit();
            ((System.ComponentModel.ISupportInitialize)emptySpaceItem4).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlGroupAnio).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem10).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem11).BeginInit();
            ((System.ComponentModel.ISupportInitialize)emptySpaceItem5).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlGroupAnioMes).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem13).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem14).BeginInit();
            ((System.ComponentModel.ISupportInitialize)emptySpaceItem6).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlGroup2).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem1).BeginInit();
            ((System.ComponentModel.ISupportInitialize)emptySpaceItem1).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem2).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlGroup4).BeginInit();
            ((System.ComponentModel.ISupportInitialize)textEdit2.Properties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)textEdit1.Properties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)spinEdit3.Properties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)spinEdit2.Properties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)spinEdit1.Properties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)comboBoxEdit4.Properties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)comboBoxEdit3.Properties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)comboBoxEdit2.Properties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)comboBoxEdit1.Properties).BeginInit();
            SuspendLayout();
            // 
            // RibbonControl
            // 
            RibbonControl.ApplicationButtonImageOptions.Image = (System.Drawing.Image)resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image");
            RibbonControl.ExpandCollapseItem.Id = 0;
            RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] { barButtonItem1 });
            RibbonControl.MaxItemId = 10;
            RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] { ribbonPage1 });
            RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            RibbonControl.SearchEditItem.EditWidth = 150;
            RibbonControl.SearchEditItem.Id = -5000;
            RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            RibbonControl.Size = new System.Drawing.Size(858, 171);
            RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            ClientPanel.Controls.Add(groupControl1);
            ClientPanel.Location = new System.Drawing.Point(0, 171);
            ClientPanel.Size = new System.Drawing.Size(858, 410);
            // 
            // GeneralSmallImageCollection
            // 
            GeneralSmallImageCollection.ImageStream = (DevExpress.Utils.ImageCollectionStreamer)resources.GetObject("GeneralSmallImageCollection.ImageStream");
            GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            // 
            // groupControl1
            // 
            groupControl1.Controls.Add(layoutControl2);
            groupControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            groupControl1.GroupStyle = DevExpress.Utils.GroupStyle.Light;
            groupControl1.Location = new System.Drawing.Point(0, 0);
            groupControl1.Name = "groupControl1";
            groupControl1.Size = new System.Drawing.Size(858, 410);
            groupControl1.TabIndex = 1;
            // 
            // layoutControl2
            // 
            layoutControl2.Controls.Add(dateEditFechaFinal);
            layoutControl2.Controls.Add(dateEditFechaInicial);
            layoutControl2.Controls.Add(comboBoxEditTipoEjecucion);
            layoutControl2.Controls.Add(spinEditDiasAtras);
            layoutControl2.Controls.Add(spinEditDiasDespuesdelMes);
            layoutControl2.Controls.Add(spinEditAnioInicio);
            layoutControl2.Controls.Add(spinEditAnioFinal);
            layoutControl2.Controls.Add(spinEditAnio);
            layoutControl2.Controls.Add(spinEditMes);
            layoutControl2.Controls.Add(comboBoxEditEmpresa);
            layoutControl2.Controls.Add(spinEditDiasHabiles);
            layoutControl2.Dock = System.Windows.Forms.DockStyle.Fill;
            layoutControl2.Location = new System.Drawing.Point(2, 28);
            layoutControl2.Name = "layoutControl2";
            layoutControl2.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(928, 398, 812, 500);
            layoutControl2.Root = layoutControlGroup1;
            layoutControl2.Size = new System.Drawing.Size(854, 380);
            layoutControl2.TabIndex = 0;
            layoutControl2.Text = "layoutControl2";
            // 
            // dateEditFechaFinal
            // 
            dateEditFechaFinal.EditValue = null;
            dateEditFechaFinal.Location = new System.Drawing.Point(559, -174);
            dateEditFechaFinal.MenuManager = RibbonControl;
            dateEditFechaFinal.Name = "dateEditFechaFinal";
            dateEditFechaFinal.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] { new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo) });
            dateEditFechaFinal.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] { new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo) });
            dateEditFechaFinal.Properties.ReadOnly = true;
            dateEditFechaFinal.Size = new System.Drawing.Size(250, 22);
            dateEditFechaFinal.StyleController = layoutControl2;
            toolTipTitleItem1.Text = "Fecha Final";
            toolTipItem1.Text = "Fecha final para cuadre de metadatos";
            toolTipTitleItem2.Text = "RalleNia";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipSeparatorItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            dateEditFechaFinal.SuperTip = superToolTip1;
            dateEditFechaFinal.TabIndex = 19;
            // 
            // dateEditFechaInicial
            // 
            dateEditFechaInicial.EditValue = null;
            dateEditFechaInicial.Location = new System.Drawing.Point(156, -174);
            dateEditFechaInicial.MenuManager = RibbonControl;
            dateEditFechaInicial.Name = "dateEditFechaInicial";
            dateEditFechaInicial.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] { new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo) });
            dateEditFechaInicial.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] { new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo) });
            dateEditFechaInicial.Properties.ReadOnly = true;
            dateEditFechaInicial.Size = new System.Drawing.Size(267, 22);
            dateEditFechaInicial.StyleController = layoutControl2;
            toolTipTitleItem3.Text = "Fecha Inicial";
            toolTipItem2.Text = "Fecha inicial para cuadre de metadatos";
            toolTipTitleItem4.Text = "RalleNia";
            superToolTip2.Items.Add(toolTipTitleItem3);
            superToolTip2.Items.Add(toolTipItem2);
            superToolTip2.Items.Add(toolTipSeparatorItem2);
            superToolTip2.Items.Add(toolTipTitleItem4);
            dateEditFechaInicial.SuperTip = superToolTip2;
            dateEditFechaInicial.TabIndex = 18;
            // 
            // comboBoxEditTipoEjecucion
            // 
            comboBoxEditTipoEjecucion.Location = new System.Drawing.Point(135, -88);
            comboBoxEditTipoEjecucion.MenuManager = RibbonControl;
            comboBoxEditTipoEjecucion.Name = "comboBoxEditTipoEjecucion";
            comboBoxEditTipoEjecucion.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] { new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo) });
            comboBoxEditTipoEjecucion.Properties.Items.AddRange(new object[] { "Dias Atras", "Por Año", "Mes y Año" });
            comboBoxEditTipoEjecucion.Size = new System.Drawing.Size(291, 22);
            comboBoxEditTipoEjecucion.StyleController = layoutControl2;
            toolTipTitleItem5.Text = "Tipo de Ejecucion";
            toolTipItem3.Text = "Define la manera en la que se desea realizar el cuadre de metadatos";
            toolTipTitleItem6.Text = "RalleNia";
            superToolTip3.Items.Add(toolTipTitleItem5);
            superToolTip3.Items.Add(toolTipItem3);
            superToolTip3.Items.Add(toolTipSeparatorItem3);
            superToolTip3.Items.Add(toolTipTitleItem6);
            comboBoxEditTipoEjecucion.SuperTip = superToolTip3;
            comboBoxEditTipoEjecucion.TabIndex = 4;
            comboBoxEditTipoEjecucion.SelectedIndexChanged += comboBoxEditTipoEjecucion_SelectedIndexChanged;
            // 
            // spinEditDiasAtras
            // 
            spinEditDiasAtras.EditValue = new decimal(new int[] { 0, 0, 0, 0 });
            spinEditDiasAtras.Location = new System.Drawing.Point(156, 42);
            spinEditDiasAtras.MenuManager = RibbonControl;
            spinEditDiasAtras.Name = "spinEditDiasAtras";
            spinEditDiasAtras.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] { new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo) });
            spinEditDiasAtras.Properties.Mask.EditMask = "n0";
            spinEditDiasAtras.Size = new System.Drawing.Size(267, 24);
            spinEditDiasAtras.StyleController = layoutControl2;
            toolTipTitleItem7.Text = "Dias Atras";
            toolTipItem4.Text = "Define la cantidad de dias a retroceder a partir de la fecha actual";
            toolTipTitleItem8.Text = "RalleNia";
            superToolTip4.Items.Add(toolTipTitleItem7);
            superToolTip4.Items.Add(toolTipItem4);
            superToolTip4.Items.Add(toolTipSeparatorItem4);
            superToolTip4.Items.Add(toolTipTitleItem8);
            spinEditDiasAtras.SuperTip = superToolTip4;
            spinEditDiasAtras.TabIndex = 6;
            spinEditDiasAtras.EditValueChanged += spinEditDiasAtras_EditValueChanged;
            // 
            // spinEditDiasDespuesdelMes
            // 
            spinEditDiasDespuesdelMes.EditValue = new decimal(new int[] { 0, 0, 0, 0 });
            spinEditDiasDespuesdelMes.Location = new System.Drawing.Point(156, 120);
            spinEditDiasDespuesdelMes.MenuManager = RibbonControl;
            spinEditDiasDespuesdelMes.Name = "spinEditDiasDespuesdelMes";
            spinEditDiasDespuesdelMes.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] { new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo) });
            spinEditDiasDespuesdelMes.Properties.Mask.EditMask = "n0";
            spinEditDiasDespuesdelMes.Size = new System.Drawing.Size(269, 24);
            spinEditDiasDespuesdelMes.StyleController = layoutControl2;
            toolTipTitleItem9.Text = "Dia después del mes";
            toolTipItem5.Text = "Define el dia en el que se realizara el cuadre de comprobantes";
            toolTipTitleItem10.Text = "RalleNia";
            superToolTip5.Items.Add(toolTipTitleItem9);
            superToolTip5.Items.Add(toolTipItem5);
            superToolTip5.Items.Add(toolTipSeparatorItem5);
            superToolTip5.Items.Add(toolTipTitleItem10);
            spinEditDiasDespuesdelMes.SuperTip = superToolTip5;
            spinEditDiasDespuesdelMes.TabIndex = 9;
            // 
            // spinEditAnioInicio
            // 
            spinEditAnioInicio.EditValue = new decimal(new int[] { 0, 0, 0, 0 });
            spinEditAnioInicio.Location = new System.Drawing.Point(156, 198);
            spinEditAnioInicio.MenuManager = RibbonControl;
            spinEditAnioInicio.Name = "spinEditAnioInicio";
            spinEditAnioInicio.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] { new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo) });
            spinEditAnioInicio.Properties.Mask.EditMask = "n0";
            spinEditAnioInicio.Size = new System.Drawing.Size(270, 24);
            spinEditAnioInicio.StyleController = layoutControl2;
            toolTipTitleItem11.Text = "Año Inicio";
            toolTipItem6.Text = "Define el año inicial en el que se realizara el cuadre de metadatos";
            toolTipTitleItem12.Text = "RalleNia";
            superToolTip6.Items.Add(toolTipTitleItem11);
            superToolTip6.Items.Add(toolTipItem6);
            superToolTip6.Items.Add(toolTipSeparatorItem6);
            superToolTip6.Items.Add(toolTipTitleItem12);
            spinEditAnioInicio.SuperTip = superToolTip6;
            spinEditAnioInicio.TabIndex = 11;
            spinEditAnioInicio.EditValueChanged += spinEditAnioInicio_EditValueChanged;
            // 
            // spinEditAnioFinal
            // 
            spinEditAnioFinal.EditValue = new decimal(new int[] { 0, 0, 0, 0 });
            spinEditAnioFinal.Location = new System.Drawing.Point(156, 226);
            spinEditAnioFinal.MenuManager = RibbonControl;
            spinEditAnioFinal.Name = "spinEditAnioFinal";
            spinEditAnioFinal.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] { new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo) });
            spinEditAnioFinal.Properties.Mask.EditMask = "n0";
            spinEditAnioFinal.Size = new System.Drawing.Size(270, 24);
            spinEditAnioFinal.StyleController = layoutControl2;
            toolTipTitleItem13.Text = "Año Final";
            toolTipItem7.Text = "Define el año final en el que se realizara el cuadre de metadatos";
            superToolTip7.Items.Add(toolTipTitleItem13);
            superToolTip7.Items.Add(toolTipItem7);
            spinEditAnioFinal.SuperTip = superToolTip7;
            spinEditAnioFinal.TabIndex = 12;
            spinEditAnioFinal.EditValueChanged += spinEditAnioFinal_EditValueChanged;
            // 
            // spinEditAnio
            // 
            spinEditAnio.EditValue = new decimal(new int[] { 0, 0, 0, 0 });
            spinEditAnio.Location = new System.Drawing.Point(156, 304);
            spinEditAnio.MenuManager = RibbonControl;
            spinEditAnio.Name = "spinEditAnio";
            spinEditAnio.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] { new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo) });
            spinEditAnio.Properties.Mask.EditMask = "n0";
            spinEditAnio.Size = new System.Drawing.Size(268, 24);
            spinEditAnio.StyleController = layoutControl2;
            toolTipTitleItem14.Text = "Año";
            toolTipItem8.Text = "Define el año en el que se desea realizar el cuadre de metadatos";
            toolTipTitleItem15.Text = "RalleNia";
            superToolTip8.Items.Add(toolTipTitleItem14);
            superToolTip8.Items.Add(toolTipItem8);
            superToolTip8.Items.Add(toolTipSeparatorItem7);
            superToolTip8.Items.Add(toolTipTitleItem15);
            spinEditAnio.SuperTip = superToolTip8;
            spinEditAnio.TabIndex = 14;
            spinEditAnio.EditValueChanged += spinEditAnio_EditValueChanged;
            // 
            // spinEditMes
            // 
            spinEditMes.EditValue = new decimal(new int[] { 0, 0, 0, 0 });
            spinEditMes.Location = new System.Drawing.Point(156, 332);
            spinEditMes.MenuManager = RibbonControl;
            spinEditMes.Name = "spinEditMes";
            spinEditMes.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] { new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo) });
            spinEditMes.Properties.Mask.EditMask = "n0";
            spinEditMes.Size = new System.Drawing.Size(268, 24);
            spinEditMes.StyleController = layoutControl2;
            toolTipTitleItem16.Text = "Mes";
            toolTipItem9.Text = "Define el mes en el que se realizara el cuadre de metadatos";
            toolTipTitleItem17.Text = "RalleNia";
            superToolTip9.Items.Add(toolTipTitleItem16);
            superToolTip9.Items.Add(toolTipItem9);
            superToolTip9.Items.Add(toolTipSeparatorItem8);
            superToolTip9.Items.Add(toolTipTitleItem17);
            spinEditMes.SuperTip = superToolTip9;
            spinEditMes.TabIndex = 15;
            spinEditMes.EditValueChanged += spinEditMes_EditValueChanged;
            // 
            // comboBoxEditEmpresa
            // 
            comboBoxEditEmpresa.Location = new System.Drawing.Point(156, -62);
            comboBoxEditEmpresa.MenuManager = RibbonControl;
            comboBoxEditEmpresa.Name = "comboBoxEditEmpresa";
            comboBoxEditEmpresa.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] { new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo) });
            comboBoxEditEmpresa.Size = new System.Drawing.Size(270, 22);
            comboBoxEditEmpresa.StyleController = layoutControl2;
            comboBoxEditEmpresa.TabIndex = 16;
            // 
            // spinEditDiasHabiles
            // 
            spinEditDiasHabiles.EditValue = new decimal(new int[] { 0, 0, 0, 0 });
            spinEditDiasHabiles.Location = new System.Drawing.Point(156, -36);
            spinEditDiasHabiles.MenuManager = RibbonControl;
            spinEditDiasHabiles.Name = "spinEditDiasHabiles";
            spinEditDiasHabiles.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] { new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo) });
            spinEditDiasHabiles.Properties.Mask.EditMask = "n0";
            spinEditDiasHabiles.Size = new System.Drawing.Size(270, 24);
            spinEditDiasHabiles.StyleController = layoutControl2;
            toolTipTitleItem18.Text = "Dias Habiles";
            toolTipItem10.Text = "Define los dias habiles a la fecha final para asegurar el cuadre de metadatos";
            toolTipTitleItem19.Text = "RalleNia";
            superToolTip10.Items.Add(toolTipTitleItem18);
            superToolTip10.Items.Add(toolTipItem10);
            superToolTip10.Items.Add(toolTipSeparatorItem9);
            superToolTip10.Items.Add(toolTipTitleItem19);
            spinEditDiasHabiles.SuperTip = superToolTip10;
            spinEditDiasHabiles.TabIndex = 17;
            spinEditDiasHabiles.EditValueChanged += spinEditDiasHabiles_EditValueChanged;
            // 
            // layoutControlGroup1
            // 
            layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            layoutControlGroup1.GroupBordersVisible = false;
            layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] { layoutControlGroupEjecucion, layoutControlGroupDiasHabiles, layoutControlGroupDiasDespuesMes, layoutControlGroupAnio, layoutControlGroupAnioMes, layoutControlGroup2 });
            layoutControlGroup1.Name = "Root";
            layoutControlGroup1.Size = new System.Drawing.Size(833, 604);
            layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlGroupEjecucion
            // 
            layoutControlGroupEjecucion.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] { layoutControlItem3, layoutControlItem6, layoutControlItem7, emptySpaceItem2 });
            layoutControlGroupEjecucion.Location = new System.Drawing.Point(0, 86);
            layoutControlGroupEjecucion.Name = "layoutControlGroupEjecucion";
            layoutControlGroupEjecucion.Size = new System.Drawing.Size(813, 130);
            layoutControlGroupEjecucion.Text = "Configuracion de Ejecucion";
            // 
            // layoutControlItem3
            // 
            layoutControlItem3.Control = comboBoxEditTipoEjecucion;
            layoutControlItem3.Location = new System.Drawing.Point(0, 0);
            layoutControlItem3.Name = "layoutControlItem3";
            layoutControlItem3.Size = new System.Drawing.Size(406, 26);
            layoutControlItem3.Text = "Tipo de Ejecucion:";
            layoutControlItem3.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize;
            layoutControlItem3.TextSize = new System.Drawing.Size(106, 16);
            layoutControlItem3.TextToControlDistance = 5;
            // 
            // layoutControlItem6
            // 
            layoutControlItem6.Control = comboBoxEditEmpresa;
            layoutControlItem6.Location = new System.Drawing.Point(0, 26);
            layoutControlItem6.Name = "layoutControlItem6";
            layoutControlItem6.Size = new System.Drawing.Size(406, 26);
            layoutControlItem6.Text = "Empresa:";
            layoutControlItem6.TextSize = new System.Drawing.Size(129, 16);
            // 
            // layoutControlItem7
            // 
            layoutControlItem7.Control = spinEditDiasHabiles;
            layoutControlItem7.Location = new System.Drawing.Point(0, 52);
            layoutControlItem7.Name = "layoutControlItem7";
            layoutControlItem7.Size = new System.Drawing.Size(406, 28);
            layoutControlItem7.Text = "Dias Habiles:";
            layoutControlItem7.TextSize = new System.Drawing.Size(129, 16);
            // 
            // emptySpaceItem2
            // 
            emptySpaceItem2.AllowHotTrack = false;
            emptySpaceItem2.Location = new System.Drawing.Point(406, 0);
            emptySpaceItem2.Name = "emptySpaceItem2";
            emptySpaceItem2.Size = new System.Drawing.Size(383, 80);
            emptySpaceItem2.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlGroupDiasHabiles
            // 
            layoutControlGroupDiasHabiles.CustomizationFormText = "Dias Atras";
            layoutControlGroupDiasHabiles.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] { layoutControlItem5, emptySpaceItem3 });
            layoutControlGroupDiasHabiles.Location = new System.Drawing.Point(0, 216);
            layoutControlGroupDiasHabiles.Name = "layoutControlGroupDiasHabiles";
            layoutControlGroupDiasHabiles.Size = new System.Drawing.Size(813, 78);
            layoutControlGroupDiasHabiles.Text = "Dias Atras";
            layoutControlGroupDiasHabiles.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // layoutControlItem5
            // 
            layoutControlItem5.Control = spinEditDiasAtras;
            layoutControlItem5.Location = new System.Drawing.Point(0, 0);
            layoutControlItem5.Name = "layoutControlItem5";
            layoutControlItem5.Size = new System.Drawing.Size(403, 28);
            layoutControlItem5.Text = "Dias Atras";
            layoutControlItem5.TextSize = new System.Drawing.Size(129, 16);
            // 
            // emptySpaceItem3
            // 
            emptySpaceItem3.AllowHotTrack = false;
            emptySpaceItem3.Location = new System.Drawing.Point(403, 0);
            emptySpaceItem3.Name = "emptySpaceItem3";
            emptySpaceItem3.Size = new System.Drawing.Size(386, 28);
            emptySpaceItem3.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlGroupDiasDespuesMes
            // 
            layoutControlGroupDiasDespuesMes.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] { layoutControlItem8, emptySpaceItem4 });
            layoutControlGroupDiasDespuesMes.Location = new System.Drawing.Point(0, 294);
            layoutControlGroupDiasDespuesMes.Name = "layoutControlGroupDiasDespuesMes";
            layoutControlGroupDiasDespuesMes.Size = new System.Drawing.Size(813, 78);
            layoutControlGroupDiasDespuesMes.Text = "Dias Despues del Mes";
            layoutControlGroupDiasDespuesMes.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // layoutControlItem8
            // 
            layoutControlItem8.Control = spinEditDiasDespuesdelMes;
            layoutControlItem8.Location = new System.Drawing.Point(0, 0);
            layoutControlItem8.Name = "layoutControlItem8";
            layoutControlItem8.Size = new System.Drawing.Size(405, 28);
            layoutControlItem8.Text = "Dias Despues del Mes:";
            layoutControlItem8.TextSize = new System.Drawing.Size(129, 16);
            // 
            // emptySpaceItem4
            // 
            emptySpaceItem4.AllowHotTrack = false;
            emptySpaceItem4.Location = new System.Drawing.Point(405, 0);
            emptySpaceItem4.Name = "emptySpaceItem4";
            emptySpaceItem4.Size = new System.Drawing.Size(384, 28);
            emptySpaceItem4.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlGroupAnio
            // 
            layoutControlGroupAnio.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] { layoutControlItem10, layoutControlItem11, emptySpaceItem5 });
            layoutControlGroupAnio.Location = new System.Drawing.Point(0, 372);
            layoutControlGroupAnio.Name = "layoutControlGroupAnio";
            layoutControlGroupAnio.Size = new System.Drawing.Size(813, 106);
            layoutControlGroupAnio.Text = "Año";
            layoutControlGroupAnio.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // layoutControlItem10
            // 
            layoutControlItem10.Control = spinEditAnioInicio;
            layoutControlItem10.Location = new System.Drawing.Point(0, 0);
            layoutControlItem10.Name = "layoutControlItem10";
            layoutControlItem10.Size = new System.Drawing.Size(406, 28);
            layoutControlItem10.Text = "Año Inicio:";
            layoutControlItem10.TextSize = new System.Drawing.Size(129, 16);
            // 
            // layoutControlItem11
            // 
            layoutControlItem11.Control = spinEditAnioFinal;
            layoutControlItem11.Location = new System.Drawing.Point(0, 28);
            layoutControlItem11.Name = "layoutControlItem11";
            layoutControlItem11.Size = new System.Drawing.Size(406, 28);
            layoutControlItem11.Text = "Año Final:";
            layoutControlItem11.TextSize = new System.Drawing.Size(129, 16);
            // 
            // emptySpaceItem5
            // 
            emptySpaceItem5.AllowHotTrack = false;
            emptySpaceItem5.Location = new System.Drawing.Point(406, 0);
            emptySpaceItem5.Name = "emptySpaceItem5";
            emptySpaceItem5.Size = new System.Drawing.Size(383, 56);
            emptySpaceItem5.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlGroupAnioMes
            // 
            layoutControlGroupAnioMes.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] { layoutControlItem13, layoutControlItem14, emptySpaceItem6 });
            layoutControlGroupAnioMes.Location = new System.Drawing.Point(0, 478);
            layoutControlGroupAnioMes.Name = "layoutControlGroupAnioMes";
            layoutControlGroupAnioMes.Size = new System.Drawing.Size(813, 106);
            layoutControlGroupAnioMes.Text = "Por Año y Mes";
            layoutControlGroupAnioMes.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // layoutControlItem13
            // 
            layoutControlItem13.Control = spinEditAnio;
            layoutControlItem13.Location = new System.Drawing.Point(0, 0);
            layoutControlItem13.Name = "layoutControlItem13";
            layoutControlItem13.Size = new System.Drawing.Size(404, 28);
            layoutControlItem13.Text = "Año:";
            layoutControlItem13.TextSize = new System.Drawing.Size(129, 16);
            // 
            // layoutControlItem14
            // 
            layoutControlItem14.Control = spinEditMes;
            layoutControlItem14.Location = new System.Drawing.Point(0, 28);
            layoutControlItem14.Name = "layoutControlItem14";
            layoutControlItem14.Size = new System.Drawing.Size(404, 28);
            layoutControlItem14.Text = "Mes:";
            layoutControlItem14.TextSize = new System.Drawing.Size(129, 16);
            // 
            // emptySpaceItem6
            // 
            emptySpaceItem6.AllowHotTrack = false;
            emptySpaceItem6.Location = new System.Drawing.Point(404, 0);
            emptySpaceItem6.Name = "emptySpaceItem6";
            emptySpaceItem6.Size = new System.Drawing.Size(385, 56);
            emptySpaceItem6.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlGroup2
            // 
            layoutControlGroup2.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] { layoutControlItem1, emptySpaceItem1, layoutControlItem2 });
            layoutControlGroup2.Location = new System.Drawing.Point(0, 0);
            layoutControlGroup2.Name = "layoutControlGroup2";
            layoutControlGroup2.Size = new System.Drawing.Size(813, 86);
            layoutControlGroup2.Text = "Fechas a cuadrar:";
            // 
            // layoutControlItem1
            // 
            layoutControlItem1.Control = dateEditFechaInicial;
            layoutControlItem1.Location = new System.Drawing.Point(0, 0);
            layoutControlItem1.Name = "layoutControlItem1";
            layoutControlItem1.Size = new System.Drawing.Size(403, 26);
            layoutControlItem1.Text = "Fecha Inicial";
            layoutControlItem1.TextSize = new System.Drawing.Size(129, 16);
            // 
            // emptySpaceItem1
            // 
            emptySpaceItem1.AllowHotTrack = false;
            emptySpaceItem1.Location = new System.Drawing.Point(0, 26);
            emptySpaceItem1.Name = "emptySpaceItem1";
            emptySpaceItem1.Size = new System.Drawing.Size(403, 10);
            emptySpaceItem1.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlItem2
            // 
            layoutControlItem2.Control = dateEditFechaFinal;
            layoutControlItem2.Location = new System.Drawing.Point(403, 0);
            layoutControlItem2.Name = "layoutControlItem2";
            layoutControlItem2.Size = new System.Drawing.Size(386, 36);
            layoutControlItem2.Text = "Fecha Final";
            layoutControlItem2.TextSize = new System.Drawing.Size(129, 16);
            // 
            // layoutControlGroup4
            // 
            layoutControlGroup4.Location = new System.Drawing.Point(0, 0);
            layoutControlGroup4.Name = "layoutControlGroup4";
            layoutControlGroup4.Size = new System.Drawing.Size(828, 287);
            // 
            // textEdit2
            // 
            textEdit2.EditValue = new decimal(new int[] { 0, 0, 0, 0 });
            textEdit2.Location = new System.Drawing.Point(142, 180);
            textEdit2.MenuManager = RibbonControl;
            textEdit2.Name = "textEdit2";
            textEdit2.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] { new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo) });
            textEdit2.Properties.EditValueChangedFiringMode = DevExpress.XtraEditors.Controls.EditValueChangedFiringMode.Default;
            textEdit2.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.None;
            textEdit2.Size = new System.Drawing.Size(263, 24);
            textEdit2.TabIndex = 7;
            // 
            // textEdit1
            // 
            textEdit1.EditValue = new decimal(new int[] { 0, 0, 0, 0 });
            textEdit1.Location = new System.Drawing.Point(142, 152);
            textEdit1.MenuManager = RibbonControl;
            textEdit1.Name = "textEdit1";
            textEdit1.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] { new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo) });
            textEdit1.Properties.EditValueChangedFiringMode = DevExpress.XtraEditors.Controls.EditValueChangedFiringMode.Default;
            textEdit1.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.None;
            textEdit1.Size = new System.Drawing.Size(263, 24);
            textEdit1.TabIndex = 6;
            // 
            // spinEdit3
            // 
            spinEdit3.EditValue = new decimal(new int[] { 0, 0, 0, 0 });
            spinEdit3.Location = new System.Drawing.Point(142, 284);
            spinEdit3.MenuManager = RibbonControl;
            spinEdit3.Name = "spinEdit3";
            spinEdit3.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] { new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo) });
            spinEdit3.Size = new System.Drawing.Size(259, 24);
            spinEdit3.TabIndex = 13;
            // 
            // spinEdit2
            // 
            spinEdit2.EditValue = new decimal(new int[] { 0, 0, 0, 0 });
            spinEdit2.Location = new System.Drawing.Point(142, 416);
            spinEdit2.MenuManager = RibbonControl;
            spinEdit2.Name = "spinEdit2";
            spinEdit2.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] { new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo) });
            spinEdit2.Size = new System.Drawing.Size(592, 24);
            spinEdit2.TabIndex = 12;
            // 
            // spinEdit1
            // 
            spinEdit1.EditValue = new decimal(new int[] { 0, 0, 0, 0 });
            spinEdit1.Location = new System.Drawing.Point(142, 388);
            spinEdit1.MenuManager = RibbonControl;
            spinEdit1.Name = "spinEdit1";
            spinEdit1.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] { new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo) });
            spinEdit1.Size = new System.Drawing.Size(592, 24);
            spinEdit1.TabIndex = 11;
            // 
            // comboBoxEdit4
            // 
            comboBoxEdit4.Location = new System.Drawing.Point(142, 362);
            comboBoxEdit4.MenuManager = RibbonControl;
            comboBoxEdit4.Name = "comboBoxEdit4";
            comboBoxEdit4.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] { new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo) });
            comboBoxEdit4.Size = new System.Drawing.Size(592, 22);
            comboBoxEdit4.TabIndex = 10;
            // 
            // comboBoxEdit3
            // 
            comboBoxEdit3.Location = new System.Drawing.Point(142, 258);
            comboBoxEdit3.MenuManager = RibbonControl;
            comboBoxEdit3.Name = "comboBoxEdit3";
            comboBoxEdit3.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] { new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo) });
            comboBoxEdit3.Size = new System.Drawing.Size(259, 22);
            comboBoxEdit3.TabIndex = 8;
            // 
            // comboBoxEdit2
            // 
            comboBoxEdit2.Location = new System.Drawing.Point(142, 126);
            comboBoxEdit2.MenuManager = RibbonControl;
            comboBoxEdit2.Name = "comboBoxEdit2";
            comboBoxEdit2.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] { new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo) });
            comboBoxEdit2.Size = new System.Drawing.Size(263, 22);
            comboBoxEdit2.TabIndex = 5;
            // 
            // comboBoxEdit1
            // 
            comboBoxEdit1.Location = new System.Drawing.Point(130, 50);
            comboBoxEdit1.MenuManager = RibbonControl;
            comboBoxEdit1.Name = "comboBoxEdit1";
            comboBoxEdit1.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] { new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo) });
            comboBoxEdit1.Size = new System.Drawing.Size(275, 22);
            comboBoxEdit1.TabIndex = 4;
            // 
            // ribbonPage1
            // 
            ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] { ribbonPageGroup1 });
            ribbonPage1.Name = "ribbonPage1";
            ribbonPage1.Text = "Proceso";
            // 
            // ribbonPageGroup1
            // 
            ribbonPageGroup1.ItemLinks.Add(barButtonItem1);
            ribbonPageGroup1.Name = "ribbonPageGroup1";
            // 
            // barButtonItem1
            // 
            barButtonItem1.Caption = "Consultar";
            barButtonItem1.Id = 9;
            barButtonItem1.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("barButtonItem1.ImageOptions.Image");
            barButtonItem1.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("barButtonItem1.ImageOptions.LargeImage");
            barButtonItem1.Name = "barButtonItem1";
            barButtonItem1.ItemClick += barButtonItem1_ItemClick;
            // 
            // xANC750010
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(7F, 16F);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(858, 611);
            IconOptions.Icon = (System.Drawing.Icon)resources.GetObject("xANC750010.IconOptions.Icon");
            Name = "xANC750010";
            ProgramadorAutor = "Carlos Ruiz Soto";
            ProgramadorUltimaModificación = "20/04/2021";
            Text = "Repaso de Metadatos";
            Load += xANC750010_Load;
            ((System.ComponentModel.ISupportInitialize)RibbonControl).EndInit();
            ((System.ComponentModel.ISupportInitialize)ClientPanel).EndInit();
            ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)GeneralSmallImageCollection).EndInit();
            ((System.ComponentModel.ISupportInitialize)RepositoryItemProgressBar1).EndInit();
            ((System.ComponentModel.ISupportInitialize)groupControl1).EndInit();
            groupControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)layoutControl2).EndInit();
            layoutControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)dateEditFechaFinal.Properties.CalendarTimeProperties).EndInit();
            ((System.ComponentModel.ISupportInitialize)dateEditFechaFinal.Properties).EndInit();
            ((System.ComponentModel.ISupportInitialize)dateEditFechaInicial.Properties.CalendarTimeProperties).EndInit();
            ((System.ComponentModel.ISupportInitialize)dateEditFechaInicial.Properties).EndInit();
            ((System.ComponentModel.ISupportInitialize)comboBoxEditTipoEjecucion.Properties).EndInit();
            ((System.ComponentModel.ISupportInitialize)spinEditDiasAtras.Properties).EndInit();
            ((System.ComponentModel.ISupportInitialize)spinEditDiasDespuesdelMes.Properties).EndInit();
            ((System.ComponentModel.ISupportInitialize)spinEditAnioInicio.Properties).EndInit();
            ((System.ComponentModel.ISupportInitialize)spinEditAnioFinal.Properties).EndInit();
            ((System.ComponentModel.ISupportInitialize)spinEditAnio.Properties).EndInit();
            ((System.ComponentModel.ISupportInitialize)spinEditMes.Properties).EndInit();
            ((System.ComponentModel.ISupportInitialize)comboBoxEditEmpresa.Properties).EndInit();
            ((System.ComponentModel.ISupportInitialize)spinEditDiasHabiles.Properties).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlGroup1).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlGroupEjecucion).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem3).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem6).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem7).EndInit();
            ((System.ComponentModel.ISupportInitialize)emptySpaceItem2).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlGroupDiasHabiles).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem5).EndInit();
            ((System.ComponentModel.ISupportInitialize)emptySpaceItem3).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlGroupDiasDespuesMes).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem8).EndInit();
            ((System.ComponentModel.ISupportInitialize)emptySpaceItem4).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlGroupAnio).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem10).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem11).EndInit();
            ((System.ComponentModel.ISupportInitialize)emptySpaceItem5).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlGroupAnioMes).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem13).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem14).EndInit();
            ((System.ComponentModel.ISupportInitialize)emptySpaceItem6).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlGroup2).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem1).EndInit();
            ((System.ComponentModel.ISupportInitialize)emptySpaceItem1).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem2).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlGroup4).EndInit();
            ((System.ComponentModel.ISupportInitialize)textEdit2.Properties).EndInit();
            ((System.ComponentModel.ISupportInitialize)textEdit1.Properties).EndInit();
            ((System.ComponentModel.ISupportInitialize)spinEdit3.Properties).EndInit();
            ((System.ComponentModel.ISupportInitialize)spinEdit2.Properties).EndInit();
            ((System.ComponentModel.ISupportInitialize)spinEdit1.Properties).EndInit();
            ((System.ComponentModel.ISupportInitialize)comboBoxEdit4.Properties).EndInit();
            ((System.ComponentModel.ISupportInitialize)comboBoxEdit3.Properties).EndInit();
            ((System.ComponentModel.ISupportInitialize)comboBoxEdit2.Properties).EndInit();
            ((System.ComponentModel.ISupportInitialize)comboBoxEdit1.Properties).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
