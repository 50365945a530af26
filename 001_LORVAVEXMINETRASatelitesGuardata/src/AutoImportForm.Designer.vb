Partial Public NotInheritable Class AutoImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AutoImportForm))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem8 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem16 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.ShowNewFormMembership1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.NewButton1 = New DevExpress.XtraBars.BarButtonItem()
        Me.ShowSearchFormMembership1 = New DevExpress.XtraBars.BarButtonItem()
        Me.ShowGenerateFormMembership1 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ShowApproveFormMembership1 = New DevExpress.XtraBars.BarButtonItem()
        Me.ShowExportFormMembership1 = New DevExpress.XtraBars.BarButtonItem()
        Me.ShowConfigExportFormMembership1 = New DevExpress.XtraBars.BarButtonItem()
        Me.SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(SplashForm), True, True)
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me._components)
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.CheckEdit7 = New DevExpress.XtraEditors.CheckEdit()
        Me.CheckEdit8 = New DevExpress.XtraEditors.CheckEdit()
        Me.CheckEdit9 = New DevExpress.XtraEditors.CheckEdit()
        Me.CheckEdit10 = New DevExpress.XtraEditors.CheckEdit()
        Me.CheckEdit11 = New DevExpress.XtraEditors.CheckEdit()
        Me.CheckEdit12 = New DevExpress.XtraEditors.CheckEdit()
        Me.SplitContainerControl1 = New DevExpress.XtraEditors.SplitContainerControl()
        Me.LayoutControl3 = New DevExpress.XtraLayout.LayoutControl()
        Me.GroupControl2 = New DevExpress.XtraEditors.GroupControl()
        Me.LayoutControl5 = New DevExpress.XtraLayout.LayoutControl()
        Me.LayoutControlGroup5 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.GroupControl4 = New DevExpress.XtraEditors.GroupControl()
        Me.LayoutControl6 = New DevExpress.XtraLayout.LayoutControl()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl9 = New DevExpress.XtraEditors.LabelControl()
        Me.LayoutControlGroup6 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem50 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem52 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem53 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem54 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlGroup7 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem55 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem56 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControl2 = New DevExpress.XtraLayout.LayoutControl()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemMemoEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn8 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn9 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn10 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn11 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn12 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn13 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn14 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemHyperLinkEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        Me.RepositoryItemCheckEdit4 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit5 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit6 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit7 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit8 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit9 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit10 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.LayoutControlGroup3 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem45 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.LookUpEdit1 = New DevExpress.XtraEditors.LookUpEdit()
        Me.CheckEdit1 = New DevExpress.XtraEditors.CheckEdit()
        Me.ButtonEdit2 = New DevExpress.XtraEditors.ButtonEdit()
        Me.ButtonEdit3 = New DevExpress.XtraEditors.ButtonEdit()
        Me.ButtonEdit4 = New DevExpress.XtraEditors.ButtonEdit()
        Me.ButtonEdit5 = New DevExpress.XtraEditors.ButtonEdit()
        Me.DateEdit1 = New DevExpress.XtraEditors.DateEdit()
        Me.ButtonEdit7 = New DevExpress.XtraEditors.ButtonEdit()
        Me.DateEdit3 = New DevExpress.XtraEditors.DateEdit()
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem37 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem38 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem39 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem40 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem41 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem42 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem43 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem44 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem46 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem47 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem48 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.CheckEdit7.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit8.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit9.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit10.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit11.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit12.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainerControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerControl1.SuspendLayout()
        CType(Me.LayoutControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl3.SuspendLayout()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl2.SuspendLayout()
        CType(Me.LayoutControl5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl4.SuspendLayout()
        CType(Me.LayoutControl6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl6.SuspendLayout()
        CType(Me.LayoutControlGroup6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem50, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem52, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem53, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem54, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem55, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem56, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl2.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemMemoEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemHyperLinkEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem45, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LookUpEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonEdit3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonEdit4.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonEdit5.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateEdit1.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonEdit7.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateEdit3.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateEdit3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem37, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem38, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem39, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem40, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem41, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem42, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem43, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem44, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem46, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem47, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem48, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.ShowSearchFormMembership1, Me.NewButton1, Me.ShowExportFormMembership1, Me.ShowConfigExportFormMembership1, Me.ShowGenerateFormMembership1, Me.ShowApproveFormMembership1})
        Me.RibbonControl.LargeImages = Me.ImageCollection1
        Me.RibbonControl.MaxItemId = 15
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.ShowNewFormMembership1})
        Me.RibbonControl.Size = New System.Drawing.Size(780, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(780, 557)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "MembershipApplicationType16x16.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "MembershipApplication16x16.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "push_pin16x16.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Pesos16x16.png")
        '
        'ShowNewFormMembership1
        '
        Me.ShowNewFormMembership1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup2, Me.RibbonPageGroup3})
        Me.ShowNewFormMembership1.Name = "PageNewMembership"
        Me.ShowNewFormMembership1.Text = "Mantenimiento de Membresías"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.NewButton1)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.ShowSearchFormMembership1)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.ShowGenerateFormMembership1)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "General"
        '
        'NewButton1
        '
        Me.NewButton1.Caption = "Nueva (alt + N)"
        Me.NewButton1.Id = 10
        Me.NewButton1.ImageOptions.LargeImageIndex = 7
        Me.NewButton1.Name = "NewButton1"
        '
        'ShowSearchFormMembership1
        '
        Me.ShowSearchFormMembership1.Caption = "Existentes (alt + E)"
        Me.ShowSearchFormMembership1.Id = 8
        Me.ShowSearchFormMembership1.ImageOptions.LargeImageIndex = 3
        Me.ShowSearchFormMembership1.Name = "ShowSearchFormMembership1"
        '
        'ShowGenerateFormMembership1
        '
        Me.ShowGenerateFormMembership1.Caption = "Cobrar (alt + C)"
        Me.ShowGenerateFormMembership1.Id = 13
        Me.ShowGenerateFormMembership1.ImageOptions.LargeImageIndex = 6
        Me.ShowGenerateFormMembership1.Name = "ShowGenerateFormMembership1"
        '
        'RibbonPageGroup3
        '
        Me.RibbonPageGroup3.ItemLinks.Add(Me.ShowApproveFormMembership1)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.ShowExportFormMembership1)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.ShowConfigExportFormMembership1)
        Me.RibbonPageGroup3.Name = "RibbonPageGroup3"
        Me.RibbonPageGroup3.Text = "General"
        '
        'ShowApproveFormMembership1
        '
        Me.ShowApproveFormMembership1.Caption = "Aprobar (alt + A)"
        Me.ShowApproveFormMembership1.Id = 14
        Me.ShowApproveFormMembership1.ImageOptions.LargeImageIndex = 8
        Me.ShowApproveFormMembership1.Name = "ShowApproveFormMembership1"
        '
        'ShowExportFormMembership1
        '
        Me.ShowExportFormMembership1.Caption = "Exportar (alt + R)"
        Me.ShowExportFormMembership1.Id = 11
        Me.ShowExportFormMembership1.ImageOptions.LargeImageIndex = 1
        Me.ShowExportFormMembership1.Name = "ShowExportFormMembership1"
        '
        'ShowConfigExportFormMembership1
        '
        Me.ShowConfigExportFormMembership1.Caption = "Configurar Exportación"
        Me.ShowConfigExportFormMembership1.Id = 12
        Me.ShowConfigExportFormMembership1.ImageOptions.LargeImageIndex = 0
        Me.ShowConfigExportFormMembership1.Name = "ShowConfigExportFormMembership1"
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollection1.ImageStream = CType(resources.GetObject(StringLookup.GetString(1663646219)), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, StringLookup.GetString(1663657512))
        Me.ImageCollection1.Images.SetKeyName(1, StringLookup.GetString(1663657560))
        Me.ImageCollection1.Images.SetKeyName(2, StringLookup.GetString(1663657546))
        Me.ImageCollection1.Images.SetKeyName(3, StringLookup.GetString(1663661673))
        Me.ImageCollection1.Images.SetKeyName(4, StringLookup.GetString(1663665628))
        Me.ImageCollection1.Images.SetKeyName(5, StringLookup.GetString(1663665640))
        Me.ImageCollection1.Images.SetKeyName(7, StringLookup.GetString(1663678433))
        Me.ImageCollection1.Images.SetKeyName(8, StringLookup.GetString(1663684433))
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.GroupControl1)
        Me.LayoutControl1.Controls.Add(Me.SplitContainerControl1)
        Me.LayoutControl1.Controls.Add(Me.LabelControl1)
        Me.LayoutControl1.Controls.Add(Me.LookUpEdit1)
        Me.LayoutControl1.Controls.Add(Me.CheckEdit1)
        Me.LayoutControl1.Controls.Add(Me.ButtonEdit2)
        Me.LayoutControl1.Controls.Add(Me.ButtonEdit3)
        Me.LayoutControl1.Controls.Add(Me.ButtonEdit4)
        Me.LayoutControl1.Controls.Add(Me.ButtonEdit5)
        Me.LayoutControl1.Controls.Add(Me.DateEdit1)
        Me.LayoutControl1.Controls.Add(Me.ButtonEdit7)
        Me.LayoutControl1.Controls.Add(Me.DateEdit3)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = StringLookup.GetString(1663635952)
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(365, 290, 471, 350)
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup2
        Me.LayoutControl1.Size = New System.Drawing.Size(780, 557)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = StringLookup.GetString(1663635952)
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.CheckEdit7)
        Me.GroupControl1.Controls.Add(Me.CheckEdit8)
        Me.GroupControl1.Controls.Add(Me.CheckEdit9)
        Me.GroupControl1.Controls.Add(Me.CheckEdit10)
        Me.GroupControl1.Controls.Add(Me.CheckEdit11)
        Me.GroupControl1.Controls.Add(Me.CheckEdit12)
        Me.GroupControl1.Location = New System.Drawing.Point(12, 194)
        Me.GroupControl1.Name = StringLookup.GetString(1663665875)
        Me.GroupControl1.Size = New System.Drawing.Size(756, 53)
        Me.GroupControl1.TabIndex = 21
        Me.GroupControl1.Text = StringLookup.GetString(1663665863)
        '
        'CheckEdit7
        '
        Me.CheckEdit7.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.CheckEdit7.Location = New System.Drawing.Point(608, 22)
        Me.CheckEdit7.MenuManager = Me.RibbonControl
        Me.CheckEdit7.Name = StringLookup.GetString(1663665894)
        Me.CheckEdit7.Properties.Caption = StringLookup.GetString(1663665924)
        Me.CheckEdit7.Size = New System.Drawing.Size(131, 19)
        Me.CheckEdit7.TabIndex = 17
        '
        'CheckEdit8
        '
        Me.CheckEdit8.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.CheckEdit8.Location = New System.Drawing.Point(456, 22)
        Me.CheckEdit8.MenuManager = Me.RibbonControl
        Me.CheckEdit8.Name = StringLookup.GetString(1663665953)
        Me.CheckEdit8.Properties.Caption = StringLookup.GetString(1663665996)
        Me.CheckEdit8.Size = New System.Drawing.Size(129, 19)
        Me.CheckEdit8.TabIndex = 16
        '
        'CheckEdit9
        '
        Me.CheckEdit9.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.CheckEdit9.Location = New System.Drawing.Point(349, 22)
        Me.CheckEdit9.MenuManager = Me.RibbonControl
        Me.CheckEdit9.Name = StringLookup.GetString(1663666038)
        Me.CheckEdit9.Properties.Caption = StringLookup.GetString(1663666078)
        Me.CheckEdit9.Size = New System.Drawing.Size(75, 19)
        Me.CheckEdit9.TabIndex = 15
        '
        'CheckEdit10
        '
        Me.CheckEdit10.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.CheckEdit10.Location = New System.Drawing.Point(238, 22)
        Me.CheckEdit10.MenuManager = Me.RibbonControl
        Me.CheckEdit10.Name = StringLookup.GetString(1663666062)
        Me.CheckEdit10.Properties.Caption = StringLookup.GetString(1663666088)
        Me.CheckEdit10.Size = New System.Drawing.Size(91, 19)
        Me.CheckEdit10.TabIndex = 14
        '
        'CheckEdit11
        '
        Me.CheckEdit11.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.CheckEdit11.Location = New System.Drawing.Point(117, 22)
        Me.CheckEdit11.MenuManager = Me.RibbonControl
        Me.CheckEdit11.Name = StringLookup.GetString(1663666141)
        Me.CheckEdit11.Properties.Caption = StringLookup.GetString(1663637710)
        Me.CheckEdit11.Size = New System.Drawing.Size(89, 19)
        Me.CheckEdit11.TabIndex = 13
        '
        'CheckEdit12
        '
        Me.CheckEdit12.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.CheckEdit12.Location = New System.Drawing.Point(17, 22)
        Me.CheckEdit12.MenuManager = Me.RibbonControl
        Me.CheckEdit12.Name = StringLookup.GetString(1663666116)
        Me.CheckEdit12.Properties.Caption = StringLookup.GetString(1663637744)
        Me.CheckEdit12.Size = New System.Drawing.Size(75, 19)
        Me.CheckEdit12.TabIndex = 12
        '
        'SplitContainerControl1
        '
        Me.SplitContainerControl1.CollapsePanel = DevExpress.XtraEditors.SplitCollapsePanel.Panel1
        Me.SplitContainerControl1.Horizontal = False
        Me.SplitContainerControl1.Location = New System.Drawing.Point(12, 251)
        Me.SplitContainerControl1.Name = StringLookup.GetString(1663635005)
        Me.SplitContainerControl1.Panel1.Controls.Add(Me.LayoutControl3)
        Me.SplitContainerControl1.Panel1.Text = StringLookup.GetString(1663634476)
        Me.SplitContainerControl1.Panel2.Controls.Add(Me.LayoutControl2)
        Me.SplitContainerControl1.Panel2.Text = StringLookup.GetString(1663635032)
        Me.SplitContainerControl1.PanelVisibility = DevExpress.XtraEditors.SplitPanelVisibility.Panel2
        Me.SplitContainerControl1.Size = New System.Drawing.Size(756, 294)
        Me.SplitContainerControl1.SplitterPosition = 114
        Me.SplitContainerControl1.TabIndex = 26
        Me.SplitContainerControl1.Text = StringLookup.GetString(1663635005)
        '
        'LayoutControl3
        '
        Me.LayoutControl3.Controls.Add(Me.GroupControl2)
        Me.LayoutControl3.Controls.Add(Me.GroupControl4)
        Me.LayoutControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl3.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl3.Name = StringLookup.GetString(1663646375)
        Me.LayoutControl3.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(295, 239, 650, 400)
        Me.LayoutControl3.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl3.Root = Me.LayoutControlGroup7
        Me.LayoutControl3.Size = New System.Drawing.Size(0, 0)
        Me.LayoutControl3.TabIndex = 0
        Me.LayoutControl3.Text = StringLookup.GetString(1663646375)
        '
        'GroupControl2
        '
        Me.GroupControl2.Controls.Add(Me.LayoutControl5)
        Me.GroupControl2.Location = New System.Drawing.Point(100, 7)
        Me.GroupControl2.Name = StringLookup.GetString(1663684422)
        Me.GroupControl2.Size = New System.Drawing.Size(24, 120)
        Me.GroupControl2.TabIndex = 5
        Me.GroupControl2.Text = StringLookup.GetString(1663684458)
        '
        'LayoutControl5
        '
        Me.LayoutControl5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl5.Location = New System.Drawing.Point(2, 20)
        Me.LayoutControl5.Name = StringLookup.GetString(1663650343)
        Me.LayoutControl5.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl5.Root = Me.LayoutControlGroup5
        Me.LayoutControl5.Size = New System.Drawing.Size(20, 98)
        Me.LayoutControl5.TabIndex = 0
        Me.LayoutControl5.Text = StringLookup.GetString(1663650343)
        '
        'LayoutControlGroup5
        '
        Me.LayoutControlGroup5.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup5.GroupBordersVisible = False
        Me.LayoutControlGroup5.Name = StringLookup.GetString(1663649061)
        Me.LayoutControlGroup5.Size = New System.Drawing.Size(20, 98)
        Me.LayoutControlGroup5.TextVisible = False
        '
        'GroupControl4
        '
        Me.GroupControl4.Controls.Add(Me.LayoutControl6)
        Me.GroupControl4.Location = New System.Drawing.Point(2, 7)
        Me.GroupControl4.Name = StringLookup.GetString(1663684509)
        Me.GroupControl4.Size = New System.Drawing.Size(94, 120)
        Me.GroupControl4.TabIndex = 4
        Me.GroupControl4.Text = StringLookup.GetString(1663652763)
        '
        'LayoutControl6
        '
        Me.LayoutControl6.Controls.Add(Me.LabelControl6)
        Me.LayoutControl6.Controls.Add(Me.LabelControl7)
        Me.LayoutControl6.Controls.Add(Me.LabelControl8)
        Me.LayoutControl6.Controls.Add(Me.LabelControl9)
        Me.LayoutControl6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl6.Location = New System.Drawing.Point(2, 20)
        Me.LayoutControl6.Name = StringLookup.GetString(1663644701)
        Me.LayoutControl6.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl6.Root = Me.LayoutControlGroup6
        Me.LayoutControl6.Size = New System.Drawing.Size(90, 98)
        Me.LayoutControl6.TabIndex = 0
        Me.LayoutControl6.Text = StringLookup.GetString(1663644701)
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(12, 63)
        Me.LabelControl6.Name = StringLookup.GetString(1663684481)
        Me.LabelControl6.Size = New System.Drawing.Size(66, 13)
        Me.LabelControl6.StyleController = Me.LayoutControl6
        Me.LabelControl6.TabIndex = 7
        Me.LabelControl6.Text = StringLookup.GetString(1663684481)
        '
        'LabelControl7
        '
        Me.LabelControl7.Location = New System.Drawing.Point(12, 46)
        Me.LabelControl7.Name = StringLookup.GetString(1663684533)
        Me.LabelControl7.Size = New System.Drawing.Size(66, 13)
        Me.LabelControl7.StyleController = Me.LayoutControl6
        Me.LabelControl7.TabIndex = 6
        Me.LabelControl7.Text = StringLookup.GetString(1663684533)
        '
        'LabelControl8
        '
        Me.LabelControl8.Location = New System.Drawing.Point(12, 29)
        Me.LabelControl8.Name = StringLookup.GetString(1663661600)
        Me.LabelControl8.Size = New System.Drawing.Size(66, 13)
        Me.LabelControl8.StyleController = Me.LayoutControl6
        Me.LabelControl8.TabIndex = 5
        Me.LabelControl8.Text = StringLookup.GetString(1663661600)
        '
        'LabelControl9
        '
        Me.LabelControl9.Location = New System.Drawing.Point(12, 12)
        Me.LabelControl9.Name = StringLookup.GetString(1663653837)
        Me.LabelControl9.Size = New System.Drawing.Size(66, 13)
        Me.LabelControl9.StyleController = Me.LayoutControl6
        Me.LabelControl9.TabIndex = 4
        Me.LabelControl9.Text = StringLookup.GetString(1663653837)
        '
        'LayoutControlGroup6
        '
        Me.LayoutControlGroup6.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup6.GroupBordersVisible = False
        Me.LayoutControlGroup6.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem50, Me.EmptySpaceItem3, Me.LayoutControlItem52, Me.LayoutControlItem53, Me.LayoutControlItem54})
        Me.LayoutControlGroup6.Name = StringLookup.GetString(1663644854)
        Me.LayoutControlGroup6.Size = New System.Drawing.Size(90, 98)
        Me.LayoutControlGroup6.TextVisible = False
        '
        'LayoutControlItem50
        '
        Me.LayoutControlItem50.Control = Me.LabelControl9
        Me.LayoutControlItem50.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem50.Name = StringLookup.GetString(1663684569)
        Me.LayoutControlItem50.Size = New System.Drawing.Size(70, 17)
        Me.LayoutControlItem50.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem50.TextVisible = False
        '
        'EmptySpaceItem3
        '
        Me.EmptySpaceItem3.AllowHotTrack = False
        Me.EmptySpaceItem3.Location = New System.Drawing.Point(0, 68)
        Me.EmptySpaceItem3.Name = StringLookup.GetString(1663641857)
        Me.EmptySpaceItem3.Size = New System.Drawing.Size(70, 10)
        Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem52
        '
        Me.LayoutControlItem52.Control = Me.LabelControl8
        Me.LayoutControlItem52.Location = New System.Drawing.Point(0, 17)
        Me.LayoutControlItem52.Name = StringLookup.GetString(1663684547)
        Me.LayoutControlItem52.Size = New System.Drawing.Size(70, 17)
        Me.LayoutControlItem52.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem52.TextVisible = False
        '
        'LayoutControlItem53
        '
        Me.LayoutControlItem53.Control = Me.LabelControl7
        Me.LayoutControlItem53.Location = New System.Drawing.Point(0, 34)
        Me.LayoutControlItem53.Name = StringLookup.GetString(1663684589)
        Me.LayoutControlItem53.Size = New System.Drawing.Size(70, 17)
        Me.LayoutControlItem53.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem53.TextVisible = False
        '
        'LayoutControlItem54
        '
        Me.LayoutControlItem54.Control = Me.LabelControl6
        Me.LayoutControlItem54.Location = New System.Drawing.Point(0, 51)
        Me.LayoutControlItem54.Name = StringLookup.GetString(1663682583)
        Me.LayoutControlItem54.Size = New System.Drawing.Size(70, 17)
        Me.LayoutControlItem54.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem54.TextVisible = False
        '
        'LayoutControlGroup7
        '
        Me.LayoutControlGroup7.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup7.GroupBordersVisible = False
        Me.LayoutControlGroup7.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem55, Me.LayoutControlItem56})
        Me.LayoutControlGroup7.Name = StringLookup.GetString(1663641837)
        Me.LayoutControlGroup7.Padding = New DevExpress.XtraLayout.Utils.Padding(0, 0, 5, 5)
        Me.LayoutControlGroup7.Size = New System.Drawing.Size(126, 134)
        Me.LayoutControlGroup7.TextVisible = False
        '
        'LayoutControlItem55
        '
        Me.LayoutControlItem55.Control = Me.GroupControl4
        Me.LayoutControlItem55.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem55.Name = StringLookup.GetString(1663682609)
        Me.LayoutControlItem55.Size = New System.Drawing.Size(98, 124)
        Me.LayoutControlItem55.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem55.TextVisible = False
        '
        'LayoutControlItem56
        '
        Me.LayoutControlItem56.Control = Me.GroupControl2
        Me.LayoutControlItem56.Location = New System.Drawing.Point(98, 0)
        Me.LayoutControlItem56.Name = StringLookup.GetString(1663682651)
        Me.LayoutControlItem56.Size = New System.Drawing.Size(28, 124)
        Me.LayoutControlItem56.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem56.TextVisible = False
        '
        'LayoutControl2
        '
        Me.LayoutControl2.Controls.Add(Me.GridControl1)
        Me.LayoutControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl2.Name = StringLookup.GetString(1663636089)
        Me.LayoutControl2.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(610, 190, 650, 400)
        Me.LayoutControl2.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl2.Root = Me.LayoutControlGroup3
        Me.LayoutControl2.Size = New System.Drawing.Size(756, 294)
        Me.LayoutControl2.TabIndex = 14
        Me.LayoutControl2.Text = StringLookup.GetString(1663636089)
        '
        'GridControl1
        '
        Me.GridControl1.AllowDrop = True
        Me.GridControl1.Location = New System.Drawing.Point(2, 12)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = StringLookup.GetString(1663664469)
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit3, Me.RepositoryItemCheckEdit4, Me.RepositoryItemCheckEdit5, Me.RepositoryItemCheckEdit6, Me.RepositoryItemCheckEdit7, Me.RepositoryItemCheckEdit8, Me.RepositoryItemCheckEdit9, Me.RepositoryItemHyperLinkEdit1, Me.RepositoryItemCheckEdit10, Me.RepositoryItemMemoEdit1, Me.RepositoryItemTextEdit1})
        Me.GridControl1.Size = New System.Drawing.Size(752, 280)
        Me.GridControl1.TabIndex = 13
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2, Me.GridColumn3, Me.GridColumn4, Me.GridColumn5, Me.GridColumn6, Me.GridColumn7, Me.GridColumn8, Me.GridColumn9, Me.GridColumn10, Me.GridColumn11, Me.GridColumn12, Me.GridColumn13, Me.GridColumn14})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = StringLookup.GetString(1663664501)
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsBehavior.ReadOnly = True
        Me.GridView1.OptionsView.ShowFooter = True
        Me.GridView1.OptionsView.ShowPreview = True
        Me.GridView1.PreviewFieldName = StringLookup.GetString(1663666228)
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = StringLookup.GetString(1663649456)
        Me.GridColumn1.FieldName = StringLookup.GetString(1663649454)
        Me.GridColumn1.Name = StringLookup.GetString(1663649503)
        Me.GridColumn1.OptionsColumn.ReadOnly = True
        Me.GridColumn1.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, StringLookup.GetString(1663649454), StringLookup.GetString(1663664528))})
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        Me.GridColumn1.Width = 90
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = StringLookup.GetString(1663649555)
        Me.GridColumn2.ColumnEdit = Me.RepositoryItemCheckEdit3
        Me.GridColumn2.FieldName = StringLookup.GetString(1663662991)
        Me.GridColumn2.MaxWidth = 60
        Me.GridColumn2.MinWidth = 60
        Me.GridColumn2.Name = StringLookup.GetString(1663664517)
        Me.GridColumn2.OptionsColumn.ReadOnly = True
        Me.GridColumn2.UnboundType = DevExpress.Data.UnboundColumnType.[Boolean]
        Me.GridColumn2.Width = 60
        '
        'RepositoryItemCheckEdit3
        '
        Me.RepositoryItemCheckEdit3.AutoHeight = False
        Me.RepositoryItemCheckEdit3.CheckStyle = CType(-1, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.RepositoryItemCheckEdit3.DisplayValueChecked = StringLookup.GetString(1663631963)
        Me.RepositoryItemCheckEdit3.DisplayValueUnchecked = StringLookup.GetString(1663637729)
        Me.RepositoryItemCheckEdit3.Name = StringLookup.GetString(1663663013)
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = StringLookup.GetString(1663640523)
        Me.GridColumn3.ColumnEdit = Me.RepositoryItemMemoEdit1
        Me.GridColumn3.FieldName = StringLookup.GetString(1663666228)
        Me.GridColumn3.Name = StringLookup.GetString(1663664557)
        Me.GridColumn3.OptionsColumn.ReadOnly = True
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 11
        Me.GridColumn3.Width = 110
        '
        'RepositoryItemMemoEdit1
        '
        Me.RepositoryItemMemoEdit1.Name = StringLookup.GetString(1663664594)
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = StringLookup.GetString(1663664620)
        Me.GridColumn4.FieldName = StringLookup.GetString(1663662596)
        Me.GridColumn4.Name = StringLookup.GetString(1663664656)
        Me.GridColumn4.OptionsColumn.ReadOnly = True
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 2
        Me.GridColumn4.Width = 68
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = StringLookup.GetString(1663664700)
        Me.GridColumn5.FieldName = StringLookup.GetString(1663641580)
        Me.GridColumn5.Name = StringLookup.GetString(1663664687)
        Me.GridColumn5.OptionsColumn.ReadOnly = True
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 3
        Me.GridColumn5.Width = 68
        '
        'GridColumn6
        '
        Me.GridColumn6.Caption = StringLookup.GetString(1663664713)
        Me.GridColumn6.FieldName = StringLookup.GetString(1663639650)
        Me.GridColumn6.Name = StringLookup.GetString(1663664762)
        Me.GridColumn6.OptionsColumn.ReadOnly = True
        Me.GridColumn6.Visible = True
        Me.GridColumn6.VisibleIndex = 4
        Me.GridColumn6.Width = 94
        '
        'GridColumn7
        '
        Me.GridColumn7.Caption = StringLookup.GetString(1663639779)
        Me.GridColumn7.FieldName = StringLookup.GetString(1663639779)
        Me.GridColumn7.Name = StringLookup.GetString(1663639839)
        Me.GridColumn7.OptionsColumn.ReadOnly = True
        Me.GridColumn7.Visible = True
        Me.GridColumn7.VisibleIndex = 5
        Me.GridColumn7.Width = 63
        '
        'GridColumn8
        '
        Me.GridColumn8.Caption = StringLookup.GetString(1663650629)
        Me.GridColumn8.FieldName = StringLookup.GetString(1663650629)
        Me.GridColumn8.Name = StringLookup.GetString(1663662462)
        Me.GridColumn8.OptionsColumn.ReadOnly = True
        Me.GridColumn8.Visible = True
        Me.GridColumn8.VisibleIndex = 6
        Me.GridColumn8.Width = 63
        '
        'GridColumn9
        '
        Me.GridColumn9.Caption = StringLookup.GetString(1663635224)
        Me.GridColumn9.DisplayFormat.FormatString = StringLookup.GetString(1663662678)
        Me.GridColumn9.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn9.FieldName = StringLookup.GetString(1663635224)
        Me.GridColumn9.Name = StringLookup.GetString(1663664742)
        Me.GridColumn9.OptionsColumn.ReadOnly = True
        Me.GridColumn9.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, StringLookup.GetString(1663635224), StringLookup.GetString(1663650861))})
        Me.GridColumn9.UnboundType = DevExpress.Data.UnboundColumnType.[Decimal]
        Me.GridColumn9.Visible = True
        Me.GridColumn9.VisibleIndex = 10
        Me.GridColumn9.Width = 63
        '
        'GridColumn10
        '
        Me.GridColumn10.Caption = StringLookup.GetString(1663635415)
        Me.GridColumn10.DisplayFormat.FormatString = StringLookup.GetString(1663662678)
        Me.GridColumn10.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn10.FieldName = StringLookup.GetString(1663635415)
        Me.GridColumn10.Name = StringLookup.GetString(1663662807)
        Me.GridColumn10.OptionsColumn.ReadOnly = True
        Me.GridColumn10.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, StringLookup.GetString(1663635415), StringLookup.GetString(1663635220))})
        Me.GridColumn10.Visible = True
        Me.GridColumn10.VisibleIndex = 9
        Me.GridColumn10.Width = 63
        '
        'GridColumn11
        '
        Me.GridColumn11.Caption = StringLookup.GetString(1663635089)
        Me.GridColumn11.FieldName = StringLookup.GetString(1663635089)
        Me.GridColumn11.Name = StringLookup.GetString(1663664770)
        Me.GridColumn11.OptionsColumn.ReadOnly = True
        Me.GridColumn11.Visible = True
        Me.GridColumn11.VisibleIndex = 1
        Me.GridColumn11.Width = 68
        '
        'GridColumn12
        '
        Me.GridColumn12.Caption = StringLookup.GetString(1663664814)
        Me.GridColumn12.FieldName = StringLookup.GetString(1663664814)
        Me.GridColumn12.Name = StringLookup.GetString(1663655223)
        '
        'GridColumn13
        '
        Me.GridColumn13.Caption = StringLookup.GetString(1663635339)
        Me.GridColumn13.DisplayFormat.FormatString = StringLookup.GetString(1663662678)
        Me.GridColumn13.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn13.FieldName = StringLookup.GetString(1663635333)
        Me.GridColumn13.Name = StringLookup.GetString(1663662846)
        Me.GridColumn13.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, StringLookup.GetString(1663635333), StringLookup.GetString(1663635220))})
        Me.GridColumn13.Visible = True
        Me.GridColumn13.VisibleIndex = 7
        '
        'GridColumn14
        '
        Me.GridColumn14.Caption = StringLookup.GetString(1663664851)
        Me.GridColumn14.FieldName = StringLookup.GetString(1663664851)
        Me.GridColumn14.Name = StringLookup.GetString(1663664835)
        Me.GridColumn14.Visible = True
        Me.GridColumn14.VisibleIndex = 8
        '
        'RepositoryItemHyperLinkEdit1
        '
        Me.RepositoryItemHyperLinkEdit1.AutoHeight = False
        Me.RepositoryItemHyperLinkEdit1.Name = StringLookup.GetString(1663664879)
        Me.RepositoryItemHyperLinkEdit1.SingleClick = True
        '
        'RepositoryItemCheckEdit4
        '
        Me.RepositoryItemCheckEdit4.AutoHeight = False
        Me.RepositoryItemCheckEdit4.CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.RepositoryItemCheckEdit4.Name = StringLookup.GetString(1663664896)
        '
        'RepositoryItemCheckEdit5
        '
        Me.RepositoryItemCheckEdit5.AutoHeight = False
        Me.RepositoryItemCheckEdit5.CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.RepositoryItemCheckEdit5.Name = StringLookup.GetString(1663664985)
        '
        'RepositoryItemCheckEdit6
        '
        Me.RepositoryItemCheckEdit6.AutoHeight = False
        Me.RepositoryItemCheckEdit6.CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.RepositoryItemCheckEdit6.Name = StringLookup.GetString(1663665013)
        '
        'RepositoryItemCheckEdit7
        '
        Me.RepositoryItemCheckEdit7.AutoHeight = False
        Me.RepositoryItemCheckEdit7.CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.RepositoryItemCheckEdit7.Name = StringLookup.GetString(1663665036)
        '
        'RepositoryItemCheckEdit8
        '
        Me.RepositoryItemCheckEdit8.AutoHeight = False
        Me.RepositoryItemCheckEdit8.CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.RepositoryItemCheckEdit8.Name = StringLookup.GetString(1663665056)
        '
        'RepositoryItemCheckEdit9
        '
        Me.RepositoryItemCheckEdit9.AutoHeight = False
        Me.RepositoryItemCheckEdit9.CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.RepositoryItemCheckEdit9.Name = StringLookup.GetString(1663665147)
        '
        'RepositoryItemCheckEdit10
        '
        Me.RepositoryItemCheckEdit10.AutoHeight = False
        Me.RepositoryItemCheckEdit10.CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.RepositoryItemCheckEdit10.Name = StringLookup.GetString(1663671317)
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.DisplayFormat.FormatString = StringLookup.GetString(1663635220)
        Me.RepositoryItemTextEdit1.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.RepositoryItemTextEdit1.Name = StringLookup.GetString(1663671339)
        '
        'LayoutControlGroup3
        '
        Me.LayoutControlGroup3.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup3.GroupBordersVisible = False
        Me.LayoutControlGroup3.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem45})
        Me.LayoutControlGroup3.Name = StringLookup.GetString(1663641837)
        Me.LayoutControlGroup3.Padding = New DevExpress.XtraLayout.Utils.Padding(0, 0, 10, 0)
        Me.LayoutControlGroup3.Size = New System.Drawing.Size(756, 294)
        Me.LayoutControlGroup3.TextVisible = False
        '
        'LayoutControlItem45
        '
        Me.LayoutControlItem45.Control = Me.GridControl1
        Me.LayoutControlItem45.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem45.Name = StringLookup.GetString(1663636326)
        Me.LayoutControlItem45.Size = New System.Drawing.Size(756, 284)
        Me.LayoutControlItem45.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem45.TextVisible = False
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font(StringLookup.GetString(1663636279), 8.25!, System.Drawing.FontStyle.Bold)
        Me.LabelControl1.Appearance.Options.UseFont = True
        Me.LabelControl1.Location = New System.Drawing.Point(12, 5)
        Me.LabelControl1.Name = StringLookup.GetString(1663682629)
        Me.LabelControl1.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me.LabelControl1.Size = New System.Drawing.Size(756, 18)
        Me.LabelControl1.StyleController = Me.LayoutControl1
        Me.LabelControl1.TabIndex = 25
        '
        'LookUpEdit1
        '
        Me.LookUpEdit1.Location = New System.Drawing.Point(194, 51)
        Me.LookUpEdit1.MenuManager = Me.RibbonControl
        Me.LookUpEdit1.Name = StringLookup.GetString(1663666157)
        Me.LookUpEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.LookUpEdit1.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo(StringLookup.GetString(1663682671), StringLookup.GetString(1663682719)), New DevExpress.XtraEditors.Controls.LookUpColumnInfo(StringLookup.GetString(1663640788), StringLookup.GetString(1663640788)), New DevExpress.XtraEditors.Controls.LookUpColumnInfo(StringLookup.GetString(1663673657), StringLookup.GetString(1663682700))})
        Me.LookUpEdit1.Size = New System.Drawing.Size(574, 20)
        Me.LookUpEdit1.StyleController = Me.LayoutControl1
        Me.LookUpEdit1.TabIndex = 24
        '
        'CheckEdit1
        '
        Me.CheckEdit1.Location = New System.Drawing.Point(12, 171)
        Me.CheckEdit1.MenuManager = Me.RibbonControl
        Me.CheckEdit1.Name = StringLookup.GetString(1663665691)
        Me.CheckEdit1.Properties.Caption = StringLookup.GetString(1663665668)
        Me.CheckEdit1.Size = New System.Drawing.Size(186, 19)
        Me.CheckEdit1.StyleController = Me.LayoutControl1
        ToolTipTitleItem1.Text = StringLookup.GetString(1663665696)
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = StringLookup.GetString(1663665748)
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = StringLookup.GetString(1663665824)
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.CheckEdit1.SuperTip = SuperToolTip1
        Me.CheckEdit1.TabIndex = 23
        Me.CheckEdit1.Visible = False
        '
        'ButtonEdit2
        '
        Me.ButtonEdit2.Location = New System.Drawing.Point(194, 147)
        Me.ButtonEdit2.MenuManager = Me.RibbonControl
        Me.ButtonEdit2.Name = StringLookup.GetString(1663664181)
        Me.ButtonEdit2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ButtonEdit2.Size = New System.Drawing.Size(194, 20)
        Me.ButtonEdit2.StyleController = Me.LayoutControl1
        ToolTipTitleItem3.Text = StringLookup.GetString(1663664214)
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = StringLookup.GetString(1663664244)
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = StringLookup.GetString(1663657094)
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.ButtonEdit2.SuperTip = SuperToolTip2
        Me.ButtonEdit2.TabIndex = 15
        '
        'ButtonEdit3
        '
        Me.ButtonEdit3.Location = New System.Drawing.Point(194, 75)
        Me.ButtonEdit3.MenuManager = Me.RibbonControl
        Me.ButtonEdit3.Name = StringLookup.GetString(1663664340)
        Me.ButtonEdit3.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ButtonEdit3.Size = New System.Drawing.Size(574, 20)
        Me.ButtonEdit3.StyleController = Me.LayoutControl1
        ToolTipTitleItem5.Text = StringLookup.GetString(1663664370)
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = StringLookup.GetString(1663664402)
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = StringLookup.GetString(1663657094)
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.ButtonEdit3.SuperTip = SuperToolTip3
        Me.ButtonEdit3.TabIndex = 14
        '
        'ButtonEdit4
        '
        Me.ButtonEdit4.Location = New System.Drawing.Point(574, 147)
        Me.ButtonEdit4.MenuManager = Me.RibbonControl
        Me.ButtonEdit4.Name = StringLookup.GetString(1663671369)
        Me.ButtonEdit4.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ButtonEdit4.Size = New System.Drawing.Size(194, 20)
        Me.ButtonEdit4.StyleController = Me.LayoutControl1
        ToolTipTitleItem7.Text = StringLookup.GetString(1663671401)
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = StringLookup.GetString(1663671445)
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = StringLookup.GetString(1663657094)
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.ButtonEdit4.SuperTip = SuperToolTip4
        Me.ButtonEdit4.TabIndex = 16
        '
        'ButtonEdit5
        '
        Me.ButtonEdit5.Location = New System.Drawing.Point(194, 99)
        Me.ButtonEdit5.MenuManager = Me.RibbonControl
        Me.ButtonEdit5.Name = StringLookup.GetString(1663671535)
        Me.ButtonEdit5.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ButtonEdit5.Size = New System.Drawing.Size(574, 20)
        Me.ButtonEdit5.StyleController = Me.LayoutControl1
        ToolTipTitleItem9.Text = StringLookup.GetString(1663664370)
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = StringLookup.GetString(1663664402)
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = StringLookup.GetString(1663665824)
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.ButtonEdit5.SuperTip = SuperToolTip5
        Me.ButtonEdit5.TabIndex = 17
        '
        'DateEdit1
        '
        Me.DateEdit1.EditValue = Nothing
        Me.DateEdit1.Location = New System.Drawing.Point(194, 27)
        Me.DateEdit1.MenuManager = Me.RibbonControl
        Me.DateEdit1.Name = StringLookup.GetString(1663671607)
        Me.DateEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DateEdit1.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.DateEdit1.Properties.Mask.EditMask = ""
        Me.DateEdit1.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.None
        Me.DateEdit1.Size = New System.Drawing.Size(194, 20)
        Me.DateEdit1.StyleController = Me.LayoutControl1
        ToolTipTitleItem11.Text = StringLookup.GetString(1663671640)
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = StringLookup.GetString(1663671629)
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = StringLookup.GetString(1663665824)
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.DateEdit1.SuperTip = SuperToolTip6
        Me.DateEdit1.TabIndex = 19
        '
        'ButtonEdit7
        '
        Me.ButtonEdit7.Location = New System.Drawing.Point(194, 123)
        Me.ButtonEdit7.MenuManager = Me.RibbonControl
        Me.ButtonEdit7.Name = StringLookup.GetString(1663671562)
        Me.ButtonEdit7.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.ButtonEdit7.Size = New System.Drawing.Size(574, 20)
        Me.ButtonEdit7.StyleController = Me.LayoutControl1
        ToolTipTitleItem13.Text = StringLookup.GetString(1663664370)
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = StringLookup.GetString(1663664402)
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = StringLookup.GetString(1663665824)
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.ButtonEdit7.SuperTip = SuperToolTip7
        Me.ButtonEdit7.TabIndex = 18
        '
        'DateEdit3
        '
        Me.DateEdit3.EditValue = Nothing
        Me.DateEdit3.Location = New System.Drawing.Point(574, 27)
        Me.DateEdit3.MenuManager = Me.RibbonControl
        Me.DateEdit3.Name = StringLookup.GetString(1663671735)
        Me.DateEdit3.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DateEdit3.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.DateEdit3.Properties.Mask.EditMask = ""
        Me.DateEdit3.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.None
        Me.DateEdit3.Size = New System.Drawing.Size(194, 20)
        Me.DateEdit3.StyleController = Me.LayoutControl1
        ToolTipTitleItem15.Text = StringLookup.GetString(1663671768)
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = StringLookup.GetString(1663671752)
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = StringLookup.GetString(1663665824)
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem8)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.DateEdit3.SuperTip = SuperToolTip8
        Me.DateEdit3.TabIndex = 20
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.CustomizationFormText = StringLookup.GetString(1663636427)
        Me.LayoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup2.GroupBordersVisible = False
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem2, Me.LayoutControlItem37, Me.LayoutControlItem38, Me.LayoutControlItem39, Me.LayoutControlItem40, Me.LayoutControlItem41, Me.LayoutControlItem42, Me.EmptySpaceItem1, Me.EmptySpaceItem2, Me.LayoutControlItem43, Me.LayoutControlItem44, Me.LayoutControlItem46, Me.LayoutControlItem47, Me.LayoutControlItem48})
        Me.LayoutControlGroup2.Name = StringLookup.GetString(1663641837)
        Me.LayoutControlGroup2.Padding = New DevExpress.XtraLayout.Utils.Padding(10, 10, 3, 10)
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(780, 557)
        Me.LayoutControlGroup2.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.ButtonEdit3
        Me.LayoutControlItem2.CustomizationFormText = StringLookup.GetString(1663671858)
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 70)
        Me.LayoutControlItem2.Name = StringLookup.GetString(1663636258)
        Me.LayoutControlItem2.Size = New System.Drawing.Size(760, 24)
        Me.LayoutControlItem2.Text = StringLookup.GetString(1663671893)
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(179, 13)
        '
        'LayoutControlItem37
        '
        Me.LayoutControlItem37.Control = Me.ButtonEdit2
        Me.LayoutControlItem37.CustomizationFormText = StringLookup.GetString(1663671905)
        Me.LayoutControlItem37.Location = New System.Drawing.Point(0, 142)
        Me.LayoutControlItem37.Name = StringLookup.GetString(1663636469)
        Me.LayoutControlItem37.Size = New System.Drawing.Size(380, 24)
        Me.LayoutControlItem37.Text = StringLookup.GetString(1663671905)
        Me.LayoutControlItem37.TextSize = New System.Drawing.Size(179, 13)
        '
        'LayoutControlItem38
        '
        Me.LayoutControlItem38.Control = Me.ButtonEdit4
        Me.LayoutControlItem38.CustomizationFormText = StringLookup.GetString(1663671950)
        Me.LayoutControlItem38.Location = New System.Drawing.Point(380, 142)
        Me.LayoutControlItem38.Name = StringLookup.GetString(1663636353)
        Me.LayoutControlItem38.Size = New System.Drawing.Size(380, 24)
        Me.LayoutControlItem38.Text = StringLookup.GetString(1663671950)
        Me.LayoutControlItem38.TextSize = New System.Drawing.Size(179, 13)
        '
        'LayoutControlItem39
        '
        Me.LayoutControlItem39.Control = Me.ButtonEdit5
        Me.LayoutControlItem39.CustomizationFormText = StringLookup.GetString(1663672061)
        Me.LayoutControlItem39.Location = New System.Drawing.Point(0, 94)
        Me.LayoutControlItem39.Name = StringLookup.GetString(1663641830)
        Me.LayoutControlItem39.Size = New System.Drawing.Size(760, 24)
        Me.LayoutControlItem39.Text = StringLookup.GetString(1663672061)
        Me.LayoutControlItem39.TextSize = New System.Drawing.Size(179, 13)
        '
        'LayoutControlItem40
        '
        Me.LayoutControlItem40.Control = Me.ButtonEdit7
        Me.LayoutControlItem40.CustomizationFormText = StringLookup.GetString(1663672072)
        Me.LayoutControlItem40.Location = New System.Drawing.Point(0, 118)
        Me.LayoutControlItem40.Name = StringLookup.GetString(1663641922)
        Me.LayoutControlItem40.Size = New System.Drawing.Size(760, 24)
        Me.LayoutControlItem40.Text = StringLookup.GetString(1663672072)
        Me.LayoutControlItem40.TextSize = New System.Drawing.Size(179, 13)
        '
        'LayoutControlItem41
        '
        Me.LayoutControlItem41.Control = Me.DateEdit1
        Me.LayoutControlItem41.CustomizationFormText = StringLookup.GetString(1663641965)
        Me.LayoutControlItem41.Location = New System.Drawing.Point(0, 22)
        Me.LayoutControlItem41.Name = StringLookup.GetString(1663641965)
        Me.LayoutControlItem41.Size = New System.Drawing.Size(380, 24)
        Me.LayoutControlItem41.Text = StringLookup.GetString(1663672101)
        Me.LayoutControlItem41.TextSize = New System.Drawing.Size(179, 13)
        '
        'LayoutControlItem42
        '
        Me.LayoutControlItem42.Control = Me.DateEdit3
        Me.LayoutControlItem42.CustomizationFormText = StringLookup.GetString(1663672130)
        Me.LayoutControlItem42.Location = New System.Drawing.Point(380, 22)
        Me.LayoutControlItem42.Name = StringLookup.GetString(1663646562)
        Me.LayoutControlItem42.Size = New System.Drawing.Size(380, 24)
        Me.LayoutControlItem42.Text = StringLookup.GetString(1663672130)
        Me.LayoutControlItem42.TextSize = New System.Drawing.Size(179, 13)
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = StringLookup.GetString(1663641948)
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(190, 166)
        Me.EmptySpaceItem1.Name = StringLookup.GetString(1663641948)
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(190, 23)
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.CustomizationFormText = StringLookup.GetString(1663636336)
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(380, 166)
        Me.EmptySpaceItem2.Name = StringLookup.GetString(1663636336)
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(380, 23)
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem43
        '
        Me.LayoutControlItem43.Control = Me.CheckEdit1
        Me.LayoutControlItem43.CustomizationFormText = StringLookup.GetString(1663644922)
        Me.LayoutControlItem43.Location = New System.Drawing.Point(0, 166)
        Me.LayoutControlItem43.Name = StringLookup.GetString(1663644922)
        Me.LayoutControlItem43.Size = New System.Drawing.Size(190, 23)
        Me.LayoutControlItem43.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem43.TextVisible = False
        Me.LayoutControlItem43.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LayoutControlItem44
        '
        Me.LayoutControlItem44.AppearanceItemCaption.FontStyleDelta = System.Drawing.FontStyle.Bold
        Me.LayoutControlItem44.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem44.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem44.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem44.Control = Me.LookUpEdit1
        Me.LayoutControlItem44.Location = New System.Drawing.Point(0, 46)
        Me.LayoutControlItem44.Name = StringLookup.GetString(1663682737)
        Me.LayoutControlItem44.Size = New System.Drawing.Size(760, 24)
        Me.LayoutControlItem44.Text = StringLookup.GetString(1663682769)
        Me.LayoutControlItem44.TextSize = New System.Drawing.Size(179, 13)
        '
        'LayoutControlItem46
        '
        Me.LayoutControlItem46.Control = Me.LabelControl1
        Me.LayoutControlItem46.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem46.Name = StringLookup.GetString(1663676688)
        Me.LayoutControlItem46.Size = New System.Drawing.Size(760, 22)
        Me.LayoutControlItem46.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem46.TextVisible = False
        '
        'LayoutControlItem47
        '
        Me.LayoutControlItem47.Control = Me.SplitContainerControl1
        Me.LayoutControlItem47.Location = New System.Drawing.Point(0, 246)
        Me.LayoutControlItem47.Name = StringLookup.GetString(1663644880)
        Me.LayoutControlItem47.Size = New System.Drawing.Size(760, 298)
        Me.LayoutControlItem47.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem47.TextVisible = False
        '
        'LayoutControlItem48
        '
        Me.LayoutControlItem48.Control = Me.GroupControl1
        Me.LayoutControlItem48.Location = New System.Drawing.Point(0, 189)
        Me.LayoutControlItem48.Name = StringLookup.GetString(1663646605)
        Me.LayoutControlItem48.Size = New System.Drawing.Size(760, 57)
        Me.LayoutControlItem48.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem48.TextVisible = False
        '
        'AutoImportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(780, 718)
        Me.DescripcionFormulario = "Formulario para la captura de membresías"
        Me.FechaCreacionFormulario = New Date(2019, 6, 18, 0, 0, 0, 0)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.Name = "AutoImportForm"
        Me.ProgramadorAutor = "José Colorado"
        Me.Text = "Mantenimiento de Membresías"
        Me.Controls.SetChildIndex(Me.RibbonControl, 0)
        Me.Controls.SetChildIndex(Me.ClientPanel, 0)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.CheckEdit7.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit8.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit9.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit10.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit11.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit12.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SplitContainerControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerControl1.ResumeLayout(False)
        CType(Me.LayoutControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl3.ResumeLayout(False)
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl2.ResumeLayout(False)
        CType(Me.LayoutControl5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl4.ResumeLayout(False)
        CType(Me.LayoutControl6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl6.ResumeLayout(False)
        CType(Me.LayoutControlGroup6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem50, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem52, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem53, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem54, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem55, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem56, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl2.ResumeLayout(False)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemMemoEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemHyperLinkEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem45, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LookUpEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonEdit3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonEdit4.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonEdit5.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateEdit1.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonEdit7.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateEdit3.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateEdit3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem37, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem38, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem39, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem40, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem41, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem42, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem43, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem44, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem46, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem47, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem48, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
