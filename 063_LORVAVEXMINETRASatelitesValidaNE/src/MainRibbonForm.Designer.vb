Partial Class MainRibbonForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem6 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem7 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem8 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem8 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem16 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip9 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem17 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem9 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem9 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem18 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip10 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem19 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem10 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem10 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem20 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip11 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem21 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem11 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem11 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem22 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainRibbonForm))
        Dim SuperToolTip12 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem23 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem12 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem12 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem24 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip13 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem25 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem13 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem13 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem26 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip14 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem27 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem14 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem28 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip15 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem29 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem15 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem14 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem30 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.RibbonControl1 = New DevExpress.XtraBars.Ribbon.RibbonControl()
        Me.PopupMenu1 = New DevExpress.XtraBars.PopupMenu(Me._components)
        Me.RibbonSubItemS = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem16 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem21 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem22 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem45 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem46 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem62 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonButtonGa = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem158 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem159 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonSubItemU = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem37 = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem48 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarSubItem140 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem139 = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem123 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem47 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem153 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem154 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem160 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem161 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem41 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem157 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonButtonHa = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem149 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem217 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonSubItemV = New DevExpress.XtraBars.BarSubItem()
        Me.ReportsButton = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonSubItemCa = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem212 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarSubItem134 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem209 = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem174 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarSubItem210 = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem175 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarSubItem211 = New DevExpress.XtraBars.BarSubItem()
        Me.AboutButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me._components)
        Me.BarButtonItem17 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem23 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem24 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem25 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarStaticItem29 = New DevExpress.XtraBars.BarStaticItem()
        Me.BarStaticItem30 = New DevExpress.XtraBars.BarStaticItem()
        Me.BarStaticItem33 = New DevExpress.XtraBars.BarStaticItem()
        Me.BarStaticItem34 = New DevExpress.XtraBars.BarStaticItem()
        Me.BarButtonItem40 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonButtonR = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem135 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonSubItemBa = New DevExpress.XtraBars.BarSubItem()
        Me.RibbonSubItemX = New DevExpress.XtraBars.BarSubItem()
        Me.RibbonSubItemY = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem156 = New DevExpress.XtraBars.BarButtonItem()
        Me.ArchiveButton = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem143 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem144 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonButtonEs = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonButtonIa = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonButtonKa = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem151 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem152 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem155 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem162 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem163 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem164 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem165 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem166 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem167 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem168 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem169 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem170 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem171 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem172 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem173 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem176 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem177 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem179 = New DevExpress.XtraBars.BarButtonItem()
        Me.HelpButton = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem181 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarSubItem184 = New DevExpress.XtraBars.BarSubItem()
        Me.EditMenu = New DevExpress.XtraBars.BarSubItem()
        Me.ViewMenu = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem187 = New DevExpress.XtraBars.BarSubItem()
        Me.WindowMenu = New DevExpress.XtraBars.BarSubItem()
        Me.HelpMenu = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem190 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem191 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem192 = New DevExpress.XtraBars.BarSubItem()
        Me.OptionsMenu = New DevExpress.XtraBars.BarSubItem()
        Me.SupportMenu = New DevExpress.XtraBars.BarSubItem()
        Me.MaintenanceMenu = New DevExpress.XtraBars.BarSubItem()
        Me.AccountMenu = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem203 = New DevExpress.XtraBars.BarSubItem()
        Me.ExportMenu = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem205 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem206 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem207 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem208 = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem213 = New DevExpress.XtraBars.BarButtonItem()
        Me.ProfileButton = New DevExpress.XtraBars.BarButtonItem()
        Me.LogoutButton = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem216 = New DevExpress.XtraBars.BarButtonItem()
        Me.SearchButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ImageCollection2 = New DevExpress.Utils.ImageCollection(Me._components)
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPage2 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup4 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPage3 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup5 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup6 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup7 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup8 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPage4 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup9 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPage5 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup10 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonStatusBar1 = New DevExpress.XtraBars.Ribbon.RibbonStatusBar()
        Me.BarButtonItem120 = New DevExpress.XtraBars.BarButtonItem()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me._components)
        CType(Me.RibbonControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl1
        '
        Me.RibbonControl1.ApplicationButtonDropDownControl = Me.PopupMenu1
        Me.RibbonControl1.ApplicationIcon = ImageResources.Logo
        Me.RibbonControl1.Categories.AddRange(New DevExpress.XtraBars.BarManagerCategory() {New DevExpress.XtraBars.BarManagerCategory(StringResources.GetString(-254413982), New System.Guid(StringResources.GetString(-254414002))), New DevExpress.XtraBars.BarManagerCategory(StringResources.GetString(-254415743), New System.Guid(StringResources.GetString(-254414045))), New DevExpress.XtraBars.BarManagerCategory(StringResources.GetString(-254414056), New System.Guid(StringResources.GetString(-254414105)))})
        Me.RibbonControl1.ExpandCollapseItem.Id = 0
        Me.RibbonControl1.Images = Me.ImageCollection1
        Me.RibbonControl1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.RibbonControl1.ExpandCollapseItem, Me.BarButtonItem16, Me.BarButtonItem17, Me.BarButtonItem21, Me.BarButtonItem22, Me.BarButtonItem23, Me.BarButtonItem24, Me.BarButtonItem25, Me.BarStaticItem29, Me.BarStaticItem30, Me.BarStaticItem33, Me.BarStaticItem34, Me.BarSubItem37, Me.BarButtonItem40, Me.BarButtonItem41, Me.BarButtonItem45, Me.BarButtonItem46, Me.BarButtonItem47, Me.BarButtonItem48, Me.BarButtonItem62, Me.BarButtonItem123, Me.RibbonButtonR, Me.RibbonSubItemS, Me.RibbonSubItemU, Me.RibbonSubItemV, Me.BarSubItem134, Me.BarButtonItem135, Me.RibbonSubItemBa, Me.RibbonSubItemX, Me.RibbonSubItemY, Me.BarSubItem139, Me.BarSubItem140, Me.RibbonSubItemCa, Me.BarButtonItem143, Me.BarButtonItem144, Me.RibbonButtonEs, Me.RibbonButtonGa, Me.RibbonButtonHa, Me.RibbonButtonIa, Me.BarButtonItem149, Me.RibbonButtonKa, Me.BarButtonItem151, Me.BarButtonItem152, Me.BarButtonItem153, Me.BarButtonItem154, Me.BarButtonItem155, Me.BarButtonItem156, Me.BarButtonItem157, Me.BarButtonItem158, Me.BarButtonItem159, Me.BarButtonItem160, Me.BarButtonItem161, Me.BarButtonItem162, Me.BarButtonItem163, Me.BarButtonItem164, Me.BarButtonItem165, Me.BarButtonItem166, Me.BarButtonItem167, Me.BarButtonItem168, Me.BarButtonItem169, Me.BarButtonItem170, Me.BarButtonItem171, Me.BarButtonItem172, Me.BarButtonItem173, Me.BarButtonItem174, Me.BarButtonItem175, Me.BarButtonItem176, Me.BarButtonItem177, Me.AboutButton, Me.BarButtonItem179, Me.HelpButton, Me.BarButtonItem181, Me.ReportsButton, Me.ArchiveButton, Me.BarSubItem184, Me.EditMenu, Me.ViewMenu, Me.BarSubItem187, Me.WindowMenu, Me.HelpMenu, Me.BarSubItem190, Me.BarSubItem191, Me.BarSubItem192, Me.OptionsMenu, Me.SupportMenu, Me.MaintenanceMenu, Me.AccountMenu, Me.BarSubItem203, Me.ExportMenu, Me.BarSubItem205, Me.BarSubItem206, Me.BarSubItem207, Me.BarSubItem208, Me.BarSubItem209, Me.BarSubItem210, Me.BarSubItem211, Me.BarButtonItem212, Me.BarButtonItem213, Me.ProfileButton, Me.LogoutButton, Me.BarButtonItem216, Me.BarButtonItem217, Me.SearchButton})
        Me.RibbonControl1.LargeImages = Me.ImageCollection2
        Me.RibbonControl1.Location = New System.Drawing.Point(0, 0)
        Me.RibbonControl1.MaxItemId = 222
        Me.RibbonControl1.Name = StringResources.GetString(-254414116)
        Me.RibbonControl1.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1, Me.RibbonPage2, Me.RibbonPage3, Me.RibbonPage4, Me.RibbonPage5})
        Me.RibbonControl1.Size = New System.Drawing.Size(1366, 143)
        Me.RibbonControl1.StatusBar = Me.RibbonStatusBar1
        '
        'PopupMenu1
        '
        Me.PopupMenu1.ItemLinks.Add(Me.RibbonSubItemS)
        Me.PopupMenu1.ItemLinks.Add(Me.RibbonSubItemU)
        Me.PopupMenu1.ItemLinks.Add(Me.RibbonSubItemV)
        Me.PopupMenu1.ItemLinks.Add(Me.BarSubItem134)
        Me.PopupMenu1.Name = StringResources.GetString(-254414168)
        Me.PopupMenu1.Ribbon = Me.RibbonControl1
        '
        'RibbonSubItemS
        '
        Me.RibbonSubItemS.Caption = StringResources.GetString(-254414153)
        Me.RibbonSubItemS.Id = 131
        Me.RibbonSubItemS.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem16, StringResources.GetString(-254414205)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem21, StringResources.GetString(-254414227)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem22, StringResources.GetString(-254414259)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem45, StringResources.GetString(-254414291)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem46, StringResources.GetString(-254414326)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem62, StringResources.GetString(-254413339)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.RibbonButtonGa, StringResources.GetString(-254413354)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem158, StringResources.GetString(-254413390)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem159, StringResources.GetString(-254413467))})
        Me.RibbonSubItemS.Name = StringResources.GetString(-254413504)
        '
        'BarButtonItem16
        '
        Me.BarButtonItem16.Caption = StringResources.GetString(-254413522)
        Me.BarButtonItem16.CategoryGuid = New System.Guid(StringResources.GetString(-254414002))
        Me.BarButtonItem16.Id = 16
        Me.BarButtonItem16.ImageOptions.LargeImageIndex = 13
        Me.BarButtonItem16.Name = StringResources.GetString(-254413536)
        ToolTipTitleItem1.Text = StringResources.GetString(-254413522)
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = StringResources.GetString(-254413555)
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = StringResources.GetString(-254444311)
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.BarButtonItem16.SuperTip = SuperToolTip1
        '
        'BarButtonItem21
        '
        Me.BarButtonItem21.Caption = StringResources.GetString(-254413605)
        Me.BarButtonItem21.CategoryGuid = New System.Guid(StringResources.GetString(-254414002))
        Me.BarButtonItem21.Id = 21
        Me.BarButtonItem21.ImageOptions.LargeImageIndex = 17
        Me.BarButtonItem21.Name = StringResources.GetString(-254413661)
        ToolTipTitleItem3.Text = StringResources.GetString(-254413605)
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = StringResources.GetString(-254413688)
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = StringResources.GetString(-254444311)
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.BarButtonItem21.SuperTip = SuperToolTip2
        '
        'BarButtonItem22
        '
        Me.BarButtonItem22.Caption = StringResources.GetString(-254413711)
        Me.BarButtonItem22.CategoryGuid = New System.Guid(StringResources.GetString(-254414002))
        Me.BarButtonItem22.Id = 22
        Me.BarButtonItem22.ImageOptions.LargeImageIndex = 11
        Me.BarButtonItem22.Name = StringResources.GetString(-254413735)
        ToolTipTitleItem5.Text = StringResources.GetString(-254413763)
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = StringResources.GetString(-254413819)
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = StringResources.GetString(-254444311)
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.BarButtonItem22.SuperTip = SuperToolTip3
        '
        'BarButtonItem45
        '
        Me.BarButtonItem45.Caption = StringResources.GetString(-254412852)
        Me.BarButtonItem45.Id = 45
        Me.BarButtonItem45.ImageOptions.LargeImageIndex = 11
        Me.BarButtonItem45.Name = StringResources.GetString(-254412883)
        ToolTipTitleItem7.Text = StringResources.GetString(-254412913)
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = StringResources.GetString(-254412907)
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = StringResources.GetString(-254444311)
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.BarButtonItem45.SuperTip = SuperToolTip4
        '
        'BarButtonItem46
        '
        Me.BarButtonItem46.Caption = StringResources.GetString(-254412987)
        Me.BarButtonItem46.Id = 46
        Me.BarButtonItem46.ImageOptions.LargeImageIndex = 22
        Me.BarButtonItem46.Name = StringResources.GetString(-254413020)
        ToolTipTitleItem9.Text = StringResources.GetString(-254413053)
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = StringResources.GetString(-254413081)
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = StringResources.GetString(-254444311)
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.BarButtonItem46.SuperTip = SuperToolTip5
        '
        'BarButtonItem62
        '
        Me.BarButtonItem62.Caption = StringResources.GetString(-254413103)
        Me.BarButtonItem62.Id = 62
        Me.BarButtonItem62.ImageOptions.LargeImageIndex = 27
        Me.BarButtonItem62.Name = StringResources.GetString(-254413178)
        ToolTipTitleItem11.Text = StringResources.GetString(-254413207)
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = StringResources.GetString(-254413248)
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = StringResources.GetString(-254444311)
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.BarButtonItem62.SuperTip = SuperToolTip6
        '
        'RibbonButtonGa
        '
        Me.RibbonButtonGa.Caption = StringResources.GetString(-254413294)
        Me.RibbonButtonGa.Id = 146
        Me.RibbonButtonGa.Name = StringResources.GetString(-254412303)
        '
        'BarButtonItem158
        '
        Me.BarButtonItem158.Caption = StringResources.GetString(-254412335)
        Me.BarButtonItem158.Id = 158
        Me.BarButtonItem158.Name = StringResources.GetString(-254412409)
        '
        'BarButtonItem159
        '
        Me.BarButtonItem159.Caption = StringResources.GetString(-254412447)
        Me.BarButtonItem159.Id = 159
        Me.BarButtonItem159.Name = StringResources.GetString(-254412449)
        '
        'RibbonSubItemU
        '
        Me.RibbonSubItemU.Caption = StringResources.GetString(-254412483)
        Me.RibbonSubItemU.Id = 132
        Me.RibbonSubItemU.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarSubItem37, StringResources.GetString(-254412531)), New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem140)})
        Me.RibbonSubItemU.Name = StringResources.GetString(-254412516)
        '
        'BarSubItem37
        '
        Me.BarSubItem37.Caption = StringResources.GetString(-254412566)
        Me.BarSubItem37.Id = 37
        Me.BarSubItem37.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem48, StringResources.GetString(-254412554))})
        Me.BarSubItem37.Name = StringResources.GetString(-254412581)
        '
        'BarButtonItem48
        '
        Me.BarButtonItem48.Caption = StringResources.GetString(-254412631)
        Me.BarButtonItem48.Description = StringResources.GetString(-254412622)
        Me.BarButtonItem48.Id = 48
        Me.BarButtonItem48.ImageOptions.LargeImageIndex = 6
        Me.BarButtonItem48.Name = StringResources.GetString(-254412694)
        ToolTipTitleItem13.Text = StringResources.GetString(-254455957)
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = StringResources.GetString(-254412723)
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = StringResources.GetString(-254444311)
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.BarButtonItem48.SuperTip = SuperToolTip7
        '
        'BarSubItem140
        '
        Me.BarSubItem140.Caption = StringResources.GetString(-254411782)
        Me.BarSubItem140.Id = 140
        Me.BarSubItem140.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem139), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem41, StringResources.GetString(-254411830)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem157, StringResources.GetString(-254411865)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.RibbonButtonHa, StringResources.GetString(-254411883)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem149, StringResources.GetString(-254411960)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem217, StringResources.GetString(-254411978))})
        Me.BarSubItem140.Name = StringResources.GetString(-254412058)
        '
        'BarSubItem139
        '
        Me.BarSubItem139.Caption = StringResources.GetString(-254412045)
        Me.BarSubItem139.Id = 139
        Me.BarSubItem139.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem123, StringResources.GetString(-254412092)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem47, StringResources.GetString(-254412116)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem153, StringResources.GetString(-254412112)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem154, StringResources.GetString(-254412178)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem160, StringResources.GetString(-254412214)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem161, StringResources.GetString(-254412250))})
        Me.BarSubItem139.Name = StringResources.GetString(-254412288)
        '
        'BarButtonItem123
        '
        Me.BarButtonItem123.Caption = StringResources.GetString(-254411282)
        Me.BarButtonItem123.Id = 123
        Me.BarButtonItem123.ImageOptions.LargeImageIndex = 33
        Me.BarButtonItem123.Name = StringResources.GetString(-254411271)
        ToolTipTitleItem15.Text = StringResources.GetString(-254411302)
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = StringResources.GetString(-254411356)
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = StringResources.GetString(-254444311)
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem8)
        SuperToolTip8.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.BarButtonItem123.SuperTip = SuperToolTip8
        '
        'BarButtonItem47
        '
        Me.BarButtonItem47.Caption = StringResources.GetString(-254411411)
        Me.BarButtonItem47.Id = 47
        Me.BarButtonItem47.ImageOptions.LargeImageIndex = 21
        Me.BarButtonItem47.Name = StringResources.GetString(-254411407)
        ToolTipTitleItem17.Text = StringResources.GetString(-254411475)
        ToolTipItem9.LeftIndent = 6
        ToolTipItem9.Text = StringResources.GetString(-254411471)
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = StringResources.GetString(-254444311)
        SuperToolTip9.Items.Add(ToolTipTitleItem17)
        SuperToolTip9.Items.Add(ToolTipItem9)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem9)
        SuperToolTip9.Items.Add(ToolTipTitleItem18)
        Me.BarButtonItem47.SuperTip = SuperToolTip9
        '
        'BarButtonItem153
        '
        Me.BarButtonItem153.Caption = StringResources.GetString(-254411541)
        Me.BarButtonItem153.Id = 153
        Me.BarButtonItem153.Name = StringResources.GetString(-254411572)
        '
        'BarButtonItem154
        '
        Me.BarButtonItem154.Caption = StringResources.GetString(-254411606)
        Me.BarButtonItem154.Id = 154
        Me.BarButtonItem154.Name = StringResources.GetString(-254411639)
        '
        'BarButtonItem160
        '
        Me.BarButtonItem160.Caption = StringResources.GetString(-254411674)
        Me.BarButtonItem160.Id = 160
        Me.BarButtonItem160.Name = StringResources.GetString(-254411705)
        '
        'BarButtonItem161
        '
        Me.BarButtonItem161.Caption = StringResources.GetString(-254411740)
        Me.BarButtonItem161.Id = 161
        Me.BarButtonItem161.Name = StringResources.GetString(-254411774)
        '
        'BarButtonItem41
        '
        Me.BarButtonItem41.Caption = StringResources.GetString(-254410753)
        Me.BarButtonItem41.Id = 41
        Me.BarButtonItem41.ImageOptions.LargeImageIndex = 21
        Me.BarButtonItem41.Name = StringResources.GetString(-254466455)
        ToolTipTitleItem19.Text = StringResources.GetString(-254410816)
        ToolTipItem10.LeftIndent = 6
        ToolTipItem10.Text = StringResources.GetString(-254410842)
        ToolTipTitleItem20.LeftIndent = 6
        ToolTipTitleItem20.Text = StringResources.GetString(-254444311)
        SuperToolTip10.Items.Add(ToolTipTitleItem19)
        SuperToolTip10.Items.Add(ToolTipItem10)
        SuperToolTip10.Items.Add(ToolTipSeparatorItem10)
        SuperToolTip10.Items.Add(ToolTipTitleItem20)
        Me.BarButtonItem41.SuperTip = SuperToolTip10
        '
        'BarButtonItem157
        '
        Me.BarButtonItem157.Caption = StringResources.GetString(-254410968)
        Me.BarButtonItem157.Id = 157
        Me.BarButtonItem157.Name = StringResources.GetString(-254410983)
        '
        'RibbonButtonHa
        '
        Me.RibbonButtonHa.Caption = StringResources.GetString(-254411059)
        Me.RibbonButtonHa.Id = 147
        Me.RibbonButtonHa.Name = StringResources.GetString(-254411101)
        '
        'BarButtonItem149
        '
        Me.BarButtonItem149.Caption = StringResources.GetString(-254411105)
        Me.BarButtonItem149.Id = 149
        Me.BarButtonItem149.Name = StringResources.GetString(-254411152)
        '
        'BarButtonItem217
        '
        Me.BarButtonItem217.Caption = StringResources.GetString(-254411228)
        Me.BarButtonItem217.Id = 217
        Me.BarButtonItem217.Name = StringResources.GetString(-254411235)
        '
        'RibbonSubItemV
        '
        Me.RibbonSubItemV.Caption = StringResources.GetString(-254426627)
        Me.RibbonSubItemV.Id = 133
        Me.RibbonSubItemV.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ReportsButton, StringResources.GetString(-254426674)), New DevExpress.XtraBars.LinkPersistInfo(Me.RibbonSubItemCa)})
        Me.RibbonSubItemV.Name = StringResources.GetString(-254426716)
        '
        'ReportsButton
        '
        Me.ReportsButton.Caption = StringResources.GetString(-254426702)
        Me.ReportsButton.Id = 182
        Me.ReportsButton.Name = StringResources.GetString(-254426773)
        '
        'RibbonSubItemCa
        '
        Me.RibbonSubItemCa.Caption = StringResources.GetString(-254426802)
        Me.RibbonSubItemCa.Id = 142
        Me.RibbonSubItemCa.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem212, StringResources.GetString(-254426786))})
        Me.RibbonSubItemCa.Name = StringResources.GetString(-254426818)
        '
        'BarButtonItem212
        '
        Me.BarButtonItem212.Caption = StringResources.GetString(-254426869)
        Me.BarButtonItem212.Id = 212
        Me.BarButtonItem212.ImageOptions.LargeImageIndex = 35
        Me.BarButtonItem212.Name = StringResources.GetString(-254426861)
        ToolTipTitleItem21.Text = StringResources.GetString(-254426869)
        ToolTipItem11.LeftIndent = 6
        ToolTipItem11.Text = StringResources.GetString(-254426894)
        ToolTipTitleItem22.LeftIndent = 6
        ToolTipTitleItem22.Text = StringResources.GetString(-254444311)
        SuperToolTip11.Items.Add(ToolTipTitleItem21)
        SuperToolTip11.Items.Add(ToolTipItem11)
        SuperToolTip11.Items.Add(ToolTipSeparatorItem11)
        SuperToolTip11.Items.Add(ToolTipTitleItem22)
        Me.BarButtonItem212.SuperTip = SuperToolTip11
        '
        'BarSubItem134
        '
        Me.BarSubItem134.Caption = StringResources.GetString(-254455910)
        Me.BarSubItem134.Id = 134
        Me.BarSubItem134.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem209), New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem210), New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem211)})
        Me.BarSubItem134.Name = StringResources.GetString(-254426996)
        '
        'BarSubItem209
        '
        Me.BarSubItem209.Caption = StringResources.GetString(-254426982)
        Me.BarSubItem209.Id = 209
        Me.BarSubItem209.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem174, StringResources.GetString(-254427026))})
        Me.BarSubItem209.Name = StringResources.GetString(-254427070)
        '
        'BarButtonItem174
        '
        Me.BarButtonItem174.Caption = StringResources.GetString(-254427089)
        Me.BarButtonItem174.Id = 174
        Me.BarButtonItem174.Name = StringResources.GetString(-254427130)
        '
        'BarSubItem210
        '
        Me.BarSubItem210.Caption = StringResources.GetString(-254426116)
        Me.BarSubItem210.Id = 210
        Me.BarSubItem210.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem175, StringResources.GetString(-254426128))})
        Me.BarSubItem210.Name = StringResources.GetString(-254426202)
        '
        'BarButtonItem175
        '
        Me.BarButtonItem175.Caption = StringResources.GetString(-254426189)
        Me.BarButtonItem175.Id = 175
        Me.BarButtonItem175.Name = StringResources.GetString(-254426260)
        '
        'BarSubItem211
        '
        Me.BarSubItem211.Caption = StringResources.GetString(-254426299)
        Me.BarSubItem211.Id = 211
        Me.BarSubItem211.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.AboutButton, StringResources.GetString(-254426281))})
        Me.BarSubItem211.Name = StringResources.GetString(-254426356)
        '
        'AboutButton
        '
        Me.AboutButton.Caption = StringResources.GetString(-254426343)
        Me.AboutButton.Id = 178
        Me.AboutButton.Name = StringResources.GetString(-254426383)
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageSize = New System.Drawing.Size(12, 12)
        Me.ImageCollection1.ImageStream = CType(resources.GetObject(StringResources.GetString(-254426456)), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, StringResources.GetString(-254426491))
        Me.ImageCollection1.Images.SetKeyName(1, StringResources.GetString(-254426514))
        Me.ImageCollection1.Images.SetKeyName(2, StringResources.GetString(-254426501))
        Me.ImageCollection1.Images.SetKeyName(3, StringResources.GetString(-254426531))
        '
        'BarButtonItem17
        '
        Me.BarButtonItem17.Caption = StringResources.GetString(-254426544)
        Me.BarButtonItem17.CategoryGuid = New System.Guid(StringResources.GetString(-254414002))
        Me.BarButtonItem17.Id = 17
        Me.BarButtonItem17.ImageOptions.LargeImageIndex = 14
        Me.BarButtonItem17.Name = StringResources.GetString(-254426565)
        ToolTipTitleItem23.Text = StringResources.GetString(-254426620)
        ToolTipItem12.LeftIndent = 6
        ToolTipItem12.Text = StringResources.GetString(-254425617)
        ToolTipTitleItem24.LeftIndent = 6
        ToolTipTitleItem24.Text = StringResources.GetString(-254444311)
        SuperToolTip12.Items.Add(ToolTipTitleItem23)
        SuperToolTip12.Items.Add(ToolTipItem12)
        SuperToolTip12.Items.Add(ToolTipSeparatorItem12)
        SuperToolTip12.Items.Add(ToolTipTitleItem24)
        Me.BarButtonItem17.SuperTip = SuperToolTip12
        Me.BarButtonItem17.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInCustomizing
        '
        'BarButtonItem23
        '
        Me.BarButtonItem23.Caption = StringResources.GetString(-254455753)
        Me.BarButtonItem23.Id = 23
        Me.BarButtonItem23.ImageOptions.LargeImageIndex = 18
        Me.BarButtonItem23.Name = StringResources.GetString(-254425681)
        '
        'BarButtonItem24
        '
        Me.BarButtonItem24.Caption = StringResources.GetString(-254455753)
        Me.BarButtonItem24.Id = 24
        Me.BarButtonItem24.ImageOptions.LargeImageIndex = 18
        Me.BarButtonItem24.Name = StringResources.GetString(-254425667)
        '
        'BarButtonItem25
        '
        Me.BarButtonItem25.Caption = StringResources.GetString(-254455753)
        Me.BarButtonItem25.Id = 25
        Me.BarButtonItem25.ImageOptions.LargeImageIndex = 18
        Me.BarButtonItem25.Name = StringResources.GetString(-254425717)
        '
        'BarStaticItem29
        '
        Me.BarStaticItem29.Caption = StringResources.GetString(-254425702)
        Me.BarStaticItem29.CategoryGuid = New System.Guid(StringResources.GetString(-254414105))
        Me.BarStaticItem29.Id = 29
        Me.BarStaticItem29.Name = StringResources.GetString(-254425751)
        '
        'BarStaticItem30
        '
        Me.BarStaticItem30.Caption = StringResources.GetString(-254425735)
        Me.BarStaticItem30.CategoryGuid = New System.Guid(StringResources.GetString(-254414105))
        Me.BarStaticItem30.Id = 30
        Me.BarStaticItem30.Name = StringResources.GetString(-254425786)
        '
        'BarStaticItem33
        '
        Me.BarStaticItem33.Caption = StringResources.GetString(-254448094)
        Me.BarStaticItem33.Description = StringResources.GetString(-254425772)
        Me.BarStaticItem33.Id = 33
        Me.BarStaticItem33.ImageOptions.ImageIndex = 0
        Me.BarStaticItem33.ItemAppearance.Normal.Options.UseBorderColor = True
        Me.BarStaticItem33.Name = StringResources.GetString(-254425847)
        '
        'BarStaticItem34
        '
        Me.BarStaticItem34.Caption = StringResources.GetString(-254425833)
        Me.BarStaticItem34.Id = 34
        Me.BarStaticItem34.ImageOptions.ImageIndex = 1
        Me.BarStaticItem34.Name = StringResources.GetString(-254425880)
        '
        'BarButtonItem40
        '
        Me.BarButtonItem40.Caption = StringResources.GetString(-254425867)
        Me.BarButtonItem40.Id = 40
        Me.BarButtonItem40.ImageOptions.LargeImageIndex = 7
        Me.BarButtonItem40.Name = StringResources.GetString(-254425900)
        ToolTipTitleItem25.Text = StringResources.GetString(-254425935)
        ToolTipItem13.LeftIndent = 6
        ToolTipItem13.Text = StringResources.GetString(-254425964)
        ToolTipTitleItem26.LeftIndent = 6
        ToolTipTitleItem26.Text = StringResources.GetString(-254444311)
        SuperToolTip13.Items.Add(ToolTipTitleItem25)
        SuperToolTip13.Items.Add(ToolTipItem13)
        SuperToolTip13.Items.Add(ToolTipSeparatorItem13)
        SuperToolTip13.Items.Add(ToolTipTitleItem26)
        Me.BarButtonItem40.SuperTip = SuperToolTip13
        '
        'RibbonButtonR
        '
        Me.RibbonButtonR.Caption = StringResources.GetString(-254426047)
        Me.RibbonButtonR.Id = 130
        Me.RibbonButtonR.ImageOptions.LargeImageIndex = 1
        Me.RibbonButtonR.Name = StringResources.GetString(-254426078)
        Me.RibbonButtonR.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'BarButtonItem135
        '
        Me.BarButtonItem135.Caption = StringResources.GetString(-254426110)
        Me.BarButtonItem135.Id = 135
        Me.BarButtonItem135.Name = StringResources.GetString(-254425118)
        '
        'RibbonSubItemBa
        '
        Me.RibbonSubItemBa.Caption = StringResources.GetString(-254425139)
        Me.RibbonSubItemBa.Id = 136
        Me.RibbonSubItemBa.Name = StringResources.GetString(-254425123)
        '
        'RibbonSubItemX
        '
        Me.RibbonSubItemX.Caption = StringResources.GetString(-254425173)
        Me.RibbonSubItemX.Id = 137
        Me.RibbonSubItemX.Name = StringResources.GetString(-254425159)
        '
        'RibbonSubItemY
        '
        Me.RibbonSubItemY.Caption = StringResources.GetString(-254425173)
        Me.RibbonSubItemY.Id = 138
        Me.RibbonSubItemY.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem156, StringResources.GetString(-254425209)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ArchiveButton, StringResources.GetString(-254425246))})
        Me.RibbonSubItemY.Name = StringResources.GetString(-254425297)
        '
        'BarButtonItem156
        '
        Me.BarButtonItem156.Caption = StringResources.GetString(-254425283)
        Me.BarButtonItem156.Id = 156
        Me.BarButtonItem156.Name = StringResources.GetString(-254425315)
        '
        'ArchiveButton
        '
        Me.ArchiveButton.Caption = StringResources.GetString(-254425347)
        Me.ArchiveButton.Id = 183
        Me.ArchiveButton.Name = StringResources.GetString(-254425426)
        '
        'BarButtonItem143
        '
        Me.BarButtonItem143.Caption = StringResources.GetString(-254425468)
        Me.BarButtonItem143.Id = 143
        Me.BarButtonItem143.Name = StringResources.GetString(-254425500)
        '
        'BarButtonItem144
        '
        Me.BarButtonItem144.Caption = StringResources.GetString(-254425535)
        Me.BarButtonItem144.Id = 144
        Me.BarButtonItem144.Name = StringResources.GetString(-254425543)
        '
        'RibbonButtonEs
        '
        Me.RibbonButtonEs.Caption = StringResources.GetString(-254425577)
        Me.RibbonButtonEs.Id = 145
        Me.RibbonButtonEs.Name = StringResources.GetString(-254424582)
        '
        'RibbonButtonIa
        '
        Me.RibbonButtonIa.Caption = StringResources.GetString(-254424613)
        Me.RibbonButtonIa.Id = 148
        Me.RibbonButtonIa.Name = StringResources.GetString(-254424650)
        '
        'RibbonButtonKa
        '
        Me.RibbonButtonKa.Caption = StringResources.GetString(-254424682)
        Me.RibbonButtonKa.Id = 150
        Me.RibbonButtonKa.Name = StringResources.GetString(-254424762)
        '
        'BarButtonItem151
        '
        Me.BarButtonItem151.Caption = StringResources.GetString(-254424774)
        Me.BarButtonItem151.Id = 151
        Me.BarButtonItem151.Name = StringResources.GetString(-254424855)
        '
        'BarButtonItem152
        '
        Me.BarButtonItem152.Caption = StringResources.GetString(-254424867)
        Me.BarButtonItem152.Id = 152
        Me.BarButtonItem152.Name = StringResources.GetString(-254424900)
        '
        'BarButtonItem155
        '
        Me.BarButtonItem155.Caption = StringResources.GetString(-254424935)
        Me.BarButtonItem155.Id = 155
        Me.BarButtonItem155.Name = StringResources.GetString(-254424968)
        '
        'BarButtonItem162
        '
        Me.BarButtonItem162.Caption = StringResources.GetString(-254425005)
        Me.BarButtonItem162.Id = 162
        Me.BarButtonItem162.Name = StringResources.GetString(-254425081)
        '
        'BarButtonItem163
        '
        Me.BarButtonItem163.Caption = StringResources.GetString(-254424069)
        Me.BarButtonItem163.Id = 163
        Me.BarButtonItem163.Name = StringResources.GetString(-254424159)
        '
        'BarButtonItem164
        '
        Me.BarButtonItem164.Caption = StringResources.GetString(-254424172)
        Me.BarButtonItem164.Id = 164
        Me.BarButtonItem164.Name = StringResources.GetString(-254424226)
        '
        'BarButtonItem165
        '
        Me.BarButtonItem165.Caption = StringResources.GetString(-254424306)
        Me.BarButtonItem165.Id = 165
        Me.BarButtonItem165.Name = StringResources.GetString(-254424326)
        '
        'BarButtonItem166
        '
        Me.BarButtonItem166.Caption = StringResources.GetString(-254424408)
        Me.BarButtonItem166.Id = 166
        Me.BarButtonItem166.Name = StringResources.GetString(-254424432)
        '
        'BarButtonItem167
        '
        Me.BarButtonItem167.Caption = StringResources.GetString(-254424485)
        Me.BarButtonItem167.Id = 167
        Me.BarButtonItem167.Name = StringResources.GetString(-254424574)
        '
        'BarButtonItem168
        '
        Me.BarButtonItem168.Caption = StringResources.GetString(-254423604)
        Me.BarButtonItem168.Id = 168
        Me.BarButtonItem168.Name = StringResources.GetString(-254423642)
        '
        'BarButtonItem169
        '
        Me.BarButtonItem169.Caption = StringResources.GetString(-254423680)
        Me.BarButtonItem169.Id = 169
        Me.BarButtonItem169.Name = StringResources.GetString(-254423691)
        '
        'BarButtonItem170
        '
        Me.BarButtonItem170.Caption = StringResources.GetString(-254423762)
        Me.BarButtonItem170.Id = 170
        Me.BarButtonItem170.Name = StringResources.GetString(-254423806)
        '
        'BarButtonItem171
        '
        Me.BarButtonItem171.Caption = StringResources.GetString(-254423814)
        Me.BarButtonItem171.Id = 171
        Me.BarButtonItem171.Name = StringResources.GetString(-254423889)
        '
        'BarButtonItem172
        '
        Me.BarButtonItem172.Caption = StringResources.GetString(-254423927)
        Me.BarButtonItem172.Id = 172
        Me.BarButtonItem172.Name = StringResources.GetString(-254423961)
        '
        'BarButtonItem173
        '
        Me.BarButtonItem173.Caption = StringResources.GetString(-254423996)
        Me.BarButtonItem173.Id = 173
        Me.BarButtonItem173.Name = StringResources.GetString(-254424025)
        '
        'BarButtonItem176
        '
        Me.BarButtonItem176.Caption = StringResources.GetString(-254424058)
        Me.BarButtonItem176.Id = 176
        Me.BarButtonItem176.Name = StringResources.GetString(-254423072)
        '
        'BarButtonItem177
        '
        Me.BarButtonItem177.Caption = StringResources.GetString(-254423078)
        Me.BarButtonItem177.Id = 177
        Me.BarButtonItem177.Name = StringResources.GetString(-254423117)
        '
        'BarButtonItem179
        '
        Me.BarButtonItem179.Caption = StringResources.GetString(-254423188)
        Me.BarButtonItem179.Id = 179
        Me.BarButtonItem179.Name = StringResources.GetString(-254423208)
        '
        'HelpButton
        '
        Me.HelpButton.Caption = StringResources.GetString(-254423284)
        Me.HelpButton.Id = 180
        Me.HelpButton.Name = StringResources.GetString(-254423317)
        '
        'BarButtonItem181
        '
        Me.BarButtonItem181.Caption = StringResources.GetString(-254423354)
        Me.BarButtonItem181.Id = 181
        Me.BarButtonItem181.Name = StringResources.GetString(-254423366)
        '
        'BarSubItem184
        '
        Me.BarSubItem184.Caption = StringResources.GetString(-254455910)
        Me.BarSubItem184.Id = 184
        Me.BarSubItem184.ImageOptions.LargeImageIndex = 6
        Me.BarSubItem184.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.EditMenu), New DevExpress.XtraBars.LinkPersistInfo(Me.ViewMenu), New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem187), New DevExpress.XtraBars.LinkPersistInfo(Me.WindowMenu), New DevExpress.XtraBars.LinkPersistInfo(Me.HelpMenu), New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem190), New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem191), New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem192), New DevExpress.XtraBars.LinkPersistInfo(Me.OptionsMenu), New DevExpress.XtraBars.LinkPersistInfo(Me.SupportMenu)})
        Me.BarSubItem184.Name = StringResources.GetString(-254423399)
        '
        'EditMenu
        '
        Me.EditMenu.Caption = StringResources.GetString(-254423425)
        Me.EditMenu.Id = 185
        Me.EditMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem163)})
        Me.EditMenu.Name = StringResources.GetString(-254423478)
        '
        'ViewMenu
        '
        Me.ViewMenu.Caption = StringResources.GetString(-254423465)
        Me.ViewMenu.Id = 186
        Me.ViewMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem164)})
        Me.ViewMenu.Name = StringResources.GetString(-254423517)
        '
        'BarSubItem187
        '
        Me.BarSubItem187.Caption = StringResources.GetString(-254423504)
        Me.BarSubItem187.Id = 187
        Me.BarSubItem187.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem168)})
        Me.BarSubItem187.Name = StringResources.GetString(-254423548)
        '
        'WindowMenu
        '
        Me.WindowMenu.Caption = StringResources.GetString(-254423535)
        Me.WindowMenu.Id = 188
        Me.WindowMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem169)})
        Me.WindowMenu.Name = StringResources.GetString(-254422556)
        '
        'HelpMenu
        '
        Me.HelpMenu.Caption = StringResources.GetString(-254422543)
        Me.HelpMenu.Id = 189
        Me.HelpMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem170)})
        Me.HelpMenu.Name = StringResources.GetString(-254422588)
        '
        'BarSubItem190
        '
        Me.BarSubItem190.Caption = StringResources.GetString(-254422575)
        Me.BarSubItem190.Id = 190
        Me.BarSubItem190.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem171)})
        Me.BarSubItem190.Name = StringResources.GetString(-254422620)
        '
        'BarSubItem191
        '
        Me.BarSubItem191.Caption = StringResources.GetString(-254422607)
        Me.BarSubItem191.Id = 191
        Me.BarSubItem191.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem172)})
        Me.BarSubItem191.Name = StringResources.GetString(-254422651)
        '
        'BarSubItem192
        '
        Me.BarSubItem192.Caption = StringResources.GetString(-254426982)
        Me.BarSubItem192.Id = 192
        Me.BarSubItem192.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem174)})
        Me.BarSubItem192.Name = StringResources.GetString(-254422638)
        '
        'OptionsMenu
        '
        Me.OptionsMenu.Caption = StringResources.GetString(-254426116)
        Me.OptionsMenu.Id = 193
        Me.OptionsMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem175), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem176), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem177)})
        Me.OptionsMenu.Name = StringResources.GetString(-254422657)
        '
        'SupportMenu
        '
        Me.SupportMenu.Caption = StringResources.GetString(-254426299)
        Me.SupportMenu.Id = 194
        Me.SupportMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.AboutButton)})
        Me.SupportMenu.Name = StringResources.GetString(-254422708)
        '
        'MaintenanceMenu
        '
        Me.MaintenanceMenu.Caption = StringResources.GetString(-254422695)
        Me.MaintenanceMenu.Id = 195
        Me.MaintenanceMenu.Name = StringResources.GetString(-254422695)
        '
        'AccountMenu
        '
        Me.AccountMenu.Caption = StringResources.GetString(-254423425)
        Me.AccountMenu.Id = 202
        Me.AccountMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem163, StringResources.GetString(-254422746))})
        Me.AccountMenu.Name = StringResources.GetString(-254422807)
        '
        'BarSubItem203
        '
        Me.BarSubItem203.Caption = StringResources.GetString(-254423465)
        Me.BarSubItem203.Id = 203
        Me.BarSubItem203.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem164, StringResources.GetString(-254422794))})
        Me.BarSubItem203.Name = StringResources.GetString(-254422851)
        '
        'ExportMenu
        '
        Me.ExportMenu.Caption = StringResources.GetString(-254423504)
        Me.ExportMenu.Id = 204
        Me.ExportMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem168, StringResources.GetString(-254422902))})
        Me.ExportMenu.Name = StringResources.GetString(-254422943)
        '
        'BarSubItem205
        '
        Me.BarSubItem205.Caption = StringResources.GetString(-254423535)
        Me.BarSubItem205.Id = 205
        Me.BarSubItem205.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem169, StringResources.GetString(-254422962))})
        Me.BarSubItem205.Name = StringResources.GetString(-254423008)
        '
        'BarSubItem206
        '
        Me.BarSubItem206.Caption = StringResources.GetString(-254423027)
        Me.BarSubItem206.Id = 206
        Me.BarSubItem206.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem170, StringResources.GetString(-254423009))})
        Me.BarSubItem206.Name = StringResources.GetString(-254422032)
        '
        'BarSubItem207
        '
        Me.BarSubItem207.Caption = StringResources.GetString(-254422575)
        Me.BarSubItem207.Id = 207
        Me.BarSubItem207.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem171, StringResources.GetString(-254422051))})
        Me.BarSubItem207.Name = StringResources.GetString(-254422129)
        '
        'BarSubItem208
        '
        Me.BarSubItem208.Caption = StringResources.GetString(-254422607)
        Me.BarSubItem208.Id = 208
        Me.BarSubItem208.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem172, StringResources.GetString(-254422116))})
        Me.BarSubItem208.Name = StringResources.GetString(-254422153)
        '
        'BarButtonItem213
        '
        Me.BarButtonItem213.Caption = StringResources.GetString(-254422204)
        Me.BarButtonItem213.Id = 213
        Me.BarButtonItem213.Name = StringResources.GetString(-254422185)
        '
        'ProfileButton
        '
        Me.ProfileButton.Caption = StringResources.GetString(-254422238)
        Me.ProfileButton.Id = 214
        Me.ProfileButton.Name = StringResources.GetString(-254422238)
        '
        'LogoutButton
        '
        Me.LogoutButton.Caption = StringResources.GetString(-254422259)
        Me.LogoutButton.Id = 215
        Me.LogoutButton.Name = StringResources.GetString(-254422259)
        '
        'BarButtonItem216
        '
        Me.BarButtonItem216.Caption = StringResources.GetString(-254422248)
        Me.BarButtonItem216.Id = 216
        Me.BarButtonItem216.Name = StringResources.GetString(-254422274)
        Me.BarButtonItem216.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'SearchButton
        '
        Me.SearchButton.Caption = StringResources.GetString(-254422327)
        Me.SearchButton.Id = 219
        Me.SearchButton.Name = StringResources.GetString(-254422362)
        ToolTipTitleItem27.Text = StringResources.GetString(-254422370)
        ToolTipItem14.LeftIndent = 6
        ToolTipItem14.Text = StringResources.GetString(-254422401)
        ToolTipTitleItem28.LeftIndent = 6
        ToolTipTitleItem28.Text = StringResources.GetString(-254444311)
        SuperToolTip14.Items.Add(ToolTipTitleItem27)
        SuperToolTip14.Items.Add(ToolTipItem14)
        SuperToolTip14.Items.Add(ToolTipTitleItem28)
        Me.SearchButton.SuperTip = SuperToolTip14
        '
        'ImageCollection2
        '
        Me.ImageCollection2.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollection2.ImageStream = CType(resources.GetObject(StringResources.GetString(-254418571)), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection2.Images.SetKeyName(0, StringResources.GetString(-254421532))
        Me.ImageCollection2.Images.SetKeyName(1, StringResources.GetString(-254421562))
        Me.ImageCollection2.Images.SetKeyName(2, StringResources.GetString(-254421598))
        Me.ImageCollection2.Images.SetKeyName(3, StringResources.GetString(-254421602))
        Me.ImageCollection2.Images.SetKeyName(4, StringResources.GetString(-254418633))
        Me.ImageCollection2.Images.SetKeyName(5, StringResources.GetString(-254421634))
        Me.ImageCollection2.Images.SetKeyName(6, StringResources.GetString(-254421713))
        Me.ImageCollection2.Images.SetKeyName(7, StringResources.GetString(-254421703))
        Me.ImageCollection2.Images.SetKeyName(8, StringResources.GetString(-254426514))
        Me.ImageCollection2.Images.SetKeyName(9, StringResources.GetString(-254421756))
        Me.ImageCollection2.Images.SetKeyName(10, StringResources.GetString(-254421783))
        Me.ImageCollection2.Images.SetKeyName(11, StringResources.GetString(-254421776))
        Me.ImageCollection2.Images.SetKeyName(12, StringResources.GetString(-254421807))
        Me.ImageCollection2.Images.SetKeyName(13, StringResources.GetString(-254421834))
        Me.ImageCollection2.Images.SetKeyName(14, StringResources.GetString(-254421863))
        Me.ImageCollection2.Images.SetKeyName(15, StringResources.GetString(-254421891))
        Me.ImageCollection2.Images.SetKeyName(16, StringResources.GetString(-254421931))
        Me.ImageCollection2.Images.SetKeyName(17, StringResources.GetString(-254421956))
        Me.ImageCollection2.Images.SetKeyName(18, StringResources.GetString(-254422008))
        Me.ImageCollection2.Images.SetKeyName(19, StringResources.GetString(-254421993))
        Me.ImageCollection2.Images.SetKeyName(20, StringResources.GetString(-254446530))
        Me.ImageCollection2.Images.SetKeyName(21, StringResources.GetString(-254446583))
        Me.ImageCollection2.Images.SetKeyName(22, StringResources.GetString(-254420996))
        Me.ImageCollection2.Images.SetKeyName(23, StringResources.GetString(-254421031))
        Me.ImageCollection2.Images.SetKeyName(24, StringResources.GetString(-254421079))
        Me.ImageCollection2.Images.SetKeyName(25, StringResources.GetString(-254426501))
        Me.ImageCollection2.Images.SetKeyName(26, StringResources.GetString(-254421065))
        Me.ImageCollection2.Images.SetKeyName(27, StringResources.GetString(-254421091))
        Me.ImageCollection2.Images.SetKeyName(28, StringResources.GetString(-254421122))
        Me.ImageCollection2.Images.SetKeyName(29, StringResources.GetString(-254421156))
        Me.ImageCollection2.Images.SetKeyName(30, StringResources.GetString(-254421234))
        Me.ImageCollection2.Images.SetKeyName(31, StringResources.GetString(-254421229))
        Me.ImageCollection2.Images.SetKeyName(32, StringResources.GetString(-254421298))
        Me.ImageCollection2.Images.SetKeyName(33, StringResources.GetString(-254426531))
        Me.ImageCollection2.Images.SetKeyName(34, StringResources.GetString(-254421312))
        Me.ImageCollection2.Images.SetKeyName(35, StringResources.GetString(-254421341))
        Me.ImageCollection2.Images.SetKeyName(36, StringResources.GetString(-254421345))
        Me.ImageCollection2.Images.SetKeyName(37, StringResources.GetString(-254421382))
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1, Me.RibbonPageGroup2})
        Me.RibbonPage1.MergeOrder = 0
        Me.RibbonPage1.Name = StringResources.GetString(-254446658)
        Me.RibbonPage1.Text = StringResources.GetString(-254421436)
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItem16)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItem21)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItem22)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItem45)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItem46)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItem62)
        Me.RibbonPageGroup1.Name = StringResources.GetString(-254446695)
        Me.RibbonPageGroup1.Text = StringResources.GetString(-254421459)
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonItem23)
        Me.RibbonPageGroup2.Name = StringResources.GetString(-254421490)
        Me.RibbonPageGroup2.Text = StringResources.GetString(-254455753)
        Me.RibbonPageGroup2.Visible = False
        '
        'RibbonPage2
        '
        Me.RibbonPage2.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup3, Me.RibbonPageGroup4})
        Me.RibbonPage2.MergeOrder = 1
        Me.RibbonPage2.Name = StringResources.GetString(-254421481)
        Me.RibbonPage2.Text = StringResources.GetString(-254420507)
        '
        'RibbonPageGroup3
        '
        Me.RibbonPageGroup3.ItemLinks.Add(Me.BarButtonItem48)
        Me.RibbonPageGroup3.Name = StringResources.GetString(-254420494)
        Me.RibbonPageGroup3.Text = StringResources.GetString(-254420525)
        '
        'RibbonPageGroup4
        '
        Me.RibbonPageGroup4.ItemLinks.Add(Me.BarButtonItem24)
        Me.RibbonPageGroup4.Name = StringResources.GetString(-254420546)
        Me.RibbonPageGroup4.Text = StringResources.GetString(-254455753)
        '
        'RibbonPage3
        '
        Me.RibbonPage3.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup5, Me.RibbonPageGroup6, Me.RibbonPageGroup7, Me.RibbonPageGroup8})
        Me.RibbonPage3.MergeOrder = 2
        Me.RibbonPage3.Name = StringResources.GetString(-254420601)
        Me.RibbonPage3.Text = StringResources.GetString(-254420587)
        '
        'RibbonPageGroup5
        '
        Me.RibbonPageGroup5.ItemLinks.Add(Me.BarButtonItem123)
        Me.RibbonPageGroup5.Name = StringResources.GetString(-254420639)
        Me.RibbonPageGroup5.Text = StringResources.GetString(-254412045)
        '
        'RibbonPageGroup6
        '
        Me.RibbonPageGroup6.ItemLinks.Add(Me.BarButtonItem41)
        Me.RibbonPageGroup6.Name = StringResources.GetString(-254420662)
        Me.RibbonPageGroup6.Text = StringResources.GetString(-254420693)
        '
        'RibbonPageGroup7
        '
        Me.RibbonPageGroup7.ItemLinks.Add(Me.BarButtonItem47)
        Me.RibbonPageGroup7.Name = StringResources.GetString(-254420726)
        Me.RibbonPageGroup7.Text = StringResources.GetString(-254420764)
        '
        'RibbonPageGroup8
        '
        Me.RibbonPageGroup8.ItemLinks.Add(Me.BarButtonItem25)
        Me.RibbonPageGroup8.Name = StringResources.GetString(-254420795)
        Me.RibbonPageGroup8.Text = StringResources.GetString(-254455753)
        '
        'RibbonPage4
        '
        Me.RibbonPage4.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup9})
        Me.RibbonPage4.MergeOrder = 3
        Me.RibbonPage4.Name = StringResources.GetString(-254420818)
        Me.RibbonPage4.Text = StringResources.GetString(-254420812)
        '
        'RibbonPageGroup9
        '
        Me.RibbonPageGroup9.ItemLinks.Add(Me.BarButtonItem40)
        Me.RibbonPageGroup9.Name = StringResources.GetString(-254420862)
        Me.RibbonPageGroup9.Text = StringResources.GetString(-254426627)
        '
        'RibbonPage5
        '
        Me.RibbonPage5.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup10})
        Me.RibbonPage5.MergeOrder = 4
        Me.RibbonPage5.Name = StringResources.GetString(-254420893)
        Me.RibbonPage5.Text = StringResources.GetString(-254420919)
        '
        'RibbonPageGroup10
        '
        Me.RibbonPageGroup10.ItemLinks.Add(Me.BarButtonItem212)
        Me.RibbonPageGroup10.Name = StringResources.GetString(-254420906)
        Me.RibbonPageGroup10.Text = StringResources.GetString(-254420935)
        '
        'RibbonStatusBar1
        '
        Me.RibbonStatusBar1.ItemLinks.Add(Me.BarStaticItem29)
        Me.RibbonStatusBar1.ItemLinks.Add(Me.BarStaticItem30)
        Me.RibbonStatusBar1.ItemLinks.Add(Me.BarStaticItem33)
        Me.RibbonStatusBar1.ItemLinks.Add(Me.BarStaticItem34)
        Me.RibbonStatusBar1.Location = New System.Drawing.Point(0, 505)
        Me.RibbonStatusBar1.Name = StringResources.GetString(-254420981)
        Me.RibbonStatusBar1.Ribbon = Me.RibbonControl1
        Me.RibbonStatusBar1.Size = New System.Drawing.Size(1366, 31)
        '
        'BarButtonItem120
        '
        Me.BarButtonItem120.Caption = StringResources.GetString(-254420971)
        Me.BarButtonItem120.Id = 120
        Me.BarButtonItem120.ImageOptions.LargeImageIndex = 7
        Me.BarButtonItem120.Name = StringResources.GetString(-254419981)
        ToolTipTitleItem29.Text = StringResources.GetString(-254420057)
        ToolTipItem15.LeftIndent = 6
        ToolTipItem15.Text = StringResources.GetString(-254420091)
        ToolTipTitleItem30.LeftIndent = 6
        ToolTipTitleItem30.Text = StringResources.GetString(-254444311)
        SuperToolTip15.Items.Add(ToolTipTitleItem29)
        SuperToolTip15.Items.Add(ToolTipItem15)
        SuperToolTip15.Items.Add(ToolTipSeparatorItem14)
        SuperToolTip15.Items.Add(ToolTipTitleItem30)
        Me.BarButtonItem120.SuperTip = SuperToolTip15
        '
        'MainRibbonForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1366, 536)
        Me.Controls.Add(Me.RibbonStatusBar1)
        Me.Controls.Add(Me.RibbonControl1)
        Me.Icon = CType(resources.GetObject(StringResources.GetString(-254468799)), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.Name = StringResources.GetString(-254420101)
        Me.Ribbon = Me.RibbonControl1
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.StatusBar = Me.RibbonStatusBar1
        Me.Text = StringResources.GetString(-254450958)
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.RibbonControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
