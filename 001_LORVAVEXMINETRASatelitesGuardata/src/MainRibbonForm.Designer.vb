<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainRibbonForm
    Inherits LORVAVEX.MINETRA.WinForms.ConsoftMainMenuRibbonMDIForm

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Componente requerido para el Administrador de formularios de Windows
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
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
        Dim ToolTipSeparatorItem14 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem28 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip15 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem29 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem15 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem15 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem30 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip16 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem31 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem16 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem16 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem32 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip17 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem33 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem17 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem17 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem34 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip18 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem35 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem18 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem18 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem36 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip19 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem37 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem19 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem19 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem38 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip20 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem39 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem20 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem20 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem40 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip21 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem41 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem21 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem21 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem42 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip22 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem43 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem22 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem22 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem44 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip23 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem45 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem23 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem23 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem46 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip24 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem47 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem24 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem24 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem48 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainRibbonForm))
        Me.ExitButton = New DevExpress.XtraBars.BarButtonItem()
        Me.PrintButton = New DevExpress.XtraBars.BarButtonItem()
        Me.HomePage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.HomeGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.FileButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ArrangeButton = New DevExpress.XtraBars.BarButtonItem()
        Me.MaximizeButton = New DevExpress.XtraBars.BarButtonItem()
        Me.StatusGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SupportButton = New DevExpress.XtraBars.BarButtonItem()
        Me.IndexButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ImportButton = New DevExpress.XtraBars.BarButtonItem()
        Me.SaveButton = New DevExpress.XtraBars.BarButtonItem()
        Me.SettingsButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ReportButton = New DevExpress.XtraBars.BarButtonItem()
        Me.HelpButton = New DevExpress.XtraBars.BarButtonItem()
        Me.SearchButton = New DevExpress.XtraBars.BarButtonItem()
        Me.RefreshButton = New DevExpress.XtraBars.BarButtonItem()
        Me.EditButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ToolsPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.ToolsGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ToolsButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ContentsButton = New DevExpress.XtraBars.BarButtonItem()
        Me.LogoutButton = New DevExpress.XtraBars.BarButtonItem()
        Me.RestoreButton = New DevExpress.XtraBars.BarButtonItem()
        Me.MinimizeButton = New DevExpress.XtraBars.BarButtonItem()
        Me.AboutButton = New DevExpress.XtraBars.BarButtonItem()
        Me.LoginButton = New DevExpress.XtraBars.BarButtonItem()
        Me.RestoreWindowButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ReportsPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.ReportsGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.PrintPreviewButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ExportButton = New DevExpress.XtraBars.BarButtonItem()
        Me.BackupButton = New DevExpress.XtraBars.BarButtonItem()
        Me.AboutLinkButton = New DevExpress.XtraBars.BarButtonItem()
        Me.WindowPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.UserButton = New DevExpress.XtraBars.BarButtonItem()
        Me.TileButton = New DevExpress.XtraBars.BarButtonItem()
        Me.CascadeButton = New DevExpress.XtraBars.BarButtonItem()
        Me.CloseButton = New DevExpress.XtraBars.BarButtonItem()
        Me.CloseAllButton = New DevExpress.XtraBars.BarButtonItem()
        Me.NextWindowButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ContentsGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ToggleButton = New DevExpress.XtraBars.BarButtonItem()
        Me.PreviousWindowButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ContextMenu = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.FileSubItem = New DevExpress.XtraBars.BarSubItem()
        Me.EditSubItem = New DevExpress.XtraBars.BarSubItem()
        Me.ViewSubItem = New DevExpress.XtraBars.BarSubItem()
        Me.DataSubItem = New DevExpress.XtraBars.BarSubItem()
        Me.ReportSubItem = New DevExpress.XtraBars.BarSubItem()
        Me.LanguageSubItem = New DevExpress.XtraBars.BarSubItem()
        Me.OptionSubItem = New DevExpress.XtraBars.BarSubItem()
        Me.WindowSubItem = New DevExpress.XtraBars.BarSubItem()
        Me.StatusButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ExtraButton = New DevExpress.XtraBars.BarButtonItem()
        Me.HelpSubItem = New DevExpress.XtraBars.BarSubItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainApplicationMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ContextMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonDropDownControl = Me.ContextMenu
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.FileButton, Me.PrintButton, Me.ExitButton, Me.RefreshButton, Me.SaveButton, Me.EditButton, Me.ReportButton, Me.SearchButton, Me.SettingsButton, Me.HelpButton, Me.ToolsButton, Me.ExportButton, Me.ImportButton, Me.BackupButton, Me.RestoreButton, Me.PrintPreviewButton, Me.AboutButton, Me.LogoutButton, Me.LoginButton, Me.UserButton, Me.CascadeButton, Me.TileButton, Me.CloseButton, Me.CloseAllButton, Me.NextWindowButton, Me.PreviousWindowButton, Me.ArrangeButton, Me.MaximizeButton, Me.MinimizeButton, Me.RestoreWindowButton, Me.ToggleButton, Me.ContentsButton, Me.IndexButton, Me.StatusButton, Me.FileSubItem, Me.ExtraButton, Me.ReportSubItem, Me.OptionSubItem, Me.WindowSubItem, Me.HelpSubItem, Me.ViewSubItem, Me.DataSubItem, Me.EditSubItem, Me.AboutLinkButton, Me.LanguageSubItem, Me.SupportButton})
        Me.RibbonControl.MaxItemId = 132
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.ToolsPage, Me.ReportsPage, Me.HomePage})
        Me.RibbonControl.Size = New System.Drawing.Size(1076, 144)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'LargeImage
        '
        Me.LargeImage.ImageStream = CType(resources.GetObject(StringLookup.a(1663696233)), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImage.Images.SetKeyName(0, StringLookup.a(1663587726))
        Me.LargeImage.Images.SetKeyName(1, StringLookup.a(1663587756))
        Me.LargeImage.Images.SetKeyName(2, StringLookup.a(1663587776))
        Me.LargeImage.Images.SetKeyName(3, StringLookup.a(1663587812))
        Me.LargeImage.Images.SetKeyName(4, StringLookup.a(1663696311))
        Me.LargeImage.Images.SetKeyName(5, StringLookup.a(1663587844))
        Me.LargeImage.Images.SetKeyName(6, StringLookup.a(1663587925))
        Me.LargeImage.Images.SetKeyName(7, StringLookup.a(1663587963))
        Me.LargeImage.Images.SetKeyName(8, StringLookup.a(1663587950))
        Me.LargeImage.Images.SetKeyName(9, StringLookup.a(1663587987))
        Me.LargeImage.Images.SetKeyName(10, StringLookup.a(1663588028))
        Me.LargeImage.Images.SetKeyName(11, StringLookup.a(1663588007))
        Me.LargeImage.Images.SetKeyName(12, StringLookup.a(1663588036))
        Me.LargeImage.Images.SetKeyName(13, StringLookup.a(1663588065))
        Me.LargeImage.Images.SetKeyName(14, StringLookup.a(1663588108))
        Me.LargeImage.Images.SetKeyName(15, StringLookup.a(1663588136))
        Me.LargeImage.Images.SetKeyName(16, StringLookup.a(1663588160))
        Me.LargeImage.Images.SetKeyName(17, StringLookup.a(1663588203))
        Me.LargeImage.Images.SetKeyName(18, StringLookup.a(1663588255))
        Me.LargeImage.Images.SetKeyName(19, StringLookup.a(1663588238))
        Me.LargeImage.Images.SetKeyName(20, StringLookup.a(1663687319))
        Me.LargeImage.Images.SetKeyName(21, StringLookup.a(1663588277))
        Me.LargeImage.Images.SetKeyName(22, StringLookup.a(1663588348))
        Me.LargeImage.Images.SetKeyName(23, StringLookup.a(1663586329))
        Me.LargeImage.Images.SetKeyName(24, StringLookup.a(1663586310))
        Me.LargeImage.Images.SetKeyName(25, StringLookup.a(1663586385))
        Me.LargeImage.Images.SetKeyName(26, StringLookup.a(1663586375))
        Me.LargeImage.Images.SetKeyName(27, StringLookup.a(1663586414))
        Me.LargeImage.Images.SetKeyName(28, StringLookup.a(1663586460))
        Me.LargeImage.Images.SetKeyName(29, StringLookup.a(1663586446))
        Me.LargeImage.Images.SetKeyName(30, StringLookup.a(1663586522))
        Me.LargeImage.Images.SetKeyName(31, StringLookup.a(1663586503))
        Me.LargeImage.Images.SetKeyName(32, StringLookup.a(1663586533))
        Me.LargeImage.Images.SetKeyName(33, StringLookup.a(1663586573))
        Me.LargeImage.Images.SetKeyName(34, StringLookup.a(1663586601))
        Me.LargeImage.Images.SetKeyName(35, StringLookup.a(1663586599))
        Me.LargeImage.Images.SetKeyName(36, StringLookup.a(1663586636))
        Me.LargeImage.Images.SetKeyName(37, StringLookup.a(1663586684))
        Me.LargeImage.Images.SetKeyName(38, StringLookup.a(1663586657))
        Me.LargeImage.Images.SetKeyName(39, StringLookup.a(1663586705))
        Me.LargeImage.Images.SetKeyName(40, StringLookup.a(1663586689))
        Me.LargeImage.Images.SetKeyName(41, StringLookup.a(1663586738))
        Me.LargeImage.Images.SetKeyName(42, StringLookup.a(1663586769))
        Me.LargeImage.Images.SetKeyName(43, StringLookup.a(1663586812))
        Me.LargeImage.Images.SetKeyName(44, StringLookup.a(1663586790))
        '
        'SmallImageStatus
        '
        Me.SmallImageStatus.ImageStream = CType(resources.GetObject(StringLookup.a(1663586874)), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageStatus.Images.SetKeyName(0, StringLookup.a(1663586911))
        Me.SmallImageStatus.Images.SetKeyName(1, StringLookup.a(1663587950))
        Me.SmallImageStatus.Images.SetKeyName(2, StringLookup.a(1663586884))
        Me.SmallImageStatus.Images.SetKeyName(3, StringLookup.a(1663586935))
        Me.SmallImageStatus.Images.SetKeyName(4, StringLookup.a(1663586970))
        Me.SmallImageStatus.Images.SetKeyName(5, StringLookup.a(1663584184))
        Me.SmallImageStatus.Images.SetKeyName(6, StringLookup.a(1663587003))
        Me.SmallImageStatus.Images.SetKeyName(7, StringLookup.a(1663586769))
        '
        'XtraConsoftToolBar1
        '
        Me.XtraConsoftToolBar1.Location = New System.Drawing.Point(1029, 144)
        Me.XtraConsoftToolBar1.Size = New System.Drawing.Size(47, 349)
        '
        'ExitButton
        '
        Me.ExitButton.Caption = StringLookup.a(1663586984)
        Me.ExitButton.Id = 51
        Me.ExitButton.LargeImageIndex = 20
        Me.ExitButton.Name = StringLookup.a(1663587028)
        '
        'PrintButton
        '
        Me.PrintButton.Caption = StringLookup.a(1663587063)
        Me.PrintButton.Id = 50
        Me.PrintButton.LargeImageIndex = 21
        Me.PrintButton.Name = StringLookup.a(1663587090)
        '
        'HomePage
        '
        Me.HomePage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.HomeGroup, Me.StatusGroup})
        Me.HomePage.Name = StringLookup.a(1663587123)
        Me.HomePage.Text = StringLookup.a(1663587109)
        '
        'HomeGroup
        '
        Me.HomeGroup.ItemLinks.Add(Me.FileButton)
        Me.HomeGroup.ItemLinks.Add(Me.ArrangeButton, True)
        Me.HomeGroup.ItemLinks.Add(Me.MaximizeButton)
        Me.HomeGroup.Name = StringLookup.a(1663642042)
        Me.HomeGroup.Text = StringLookup.a(1663691137)
        '
        'FileButton
        '
        Me.FileButton.Caption = StringLookup.a(1663587154)
        Me.FileButton.Id = 49
        Me.FileButton.LargeImageIndex = 7
        Me.FileButton.Name = StringLookup.a(1663587185)
        ToolTipTitleItem1.Text = StringLookup.a(1663587174)
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = StringLookup.a(1663587205)
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = StringLookup.a(1663657094)
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.FileButton.SuperTip = SuperToolTip1
        '
        'ArrangeButton
        '
        Me.ArrangeButton.Caption = StringLookup.a(1663587287)
        Me.ArrangeButton.Id = 84
        Me.ArrangeButton.LargeImageIndex = 40
        Me.ArrangeButton.Name = StringLookup.a(1663587316)
        ToolTipTitleItem3.Text = StringLookup.a(1663587287)
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = StringLookup.a(1663593500)
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = StringLookup.a(1663657094)
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.ArrangeButton.SuperTip = SuperToolTip2
        '
        'MaximizeButton
        '
        Me.MaximizeButton.Caption = StringLookup.a(1663593611)
        Me.MaximizeButton.Id = 85
        Me.MaximizeButton.LargeImageIndex = 41
        Me.MaximizeButton.Name = StringLookup.a(1663593644)
        ToolTipTitleItem5.Text = StringLookup.a(1663593611)
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = StringLookup.a(1663593672)
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = StringLookup.a(1663657094)
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.MaximizeButton.SuperTip = SuperToolTip3
        '
        'StatusGroup
        '
        Me.StatusGroup.ItemLinks.Add(Me.SupportButton)
        Me.StatusGroup.ItemLinks.Add(Me.IndexButton)
        Me.StatusGroup.Name = StringLookup.a(1663656635)
        Me.StatusGroup.Text = StringLookup.a(1663593763)
        '
        'SupportButton
        '
        Me.SupportButton.Caption = StringLookup.a(1663593811)
        Me.SupportButton.Id = 131
        Me.SupportButton.LargeImageIndex = 8
        Me.SupportButton.Name = StringLookup.a(1663593851)
        ToolTipTitleItem7.Text = StringLookup.a(1663593825)
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = StringLookup.a(1663593865)
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = StringLookup.a(1663657094)
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.SupportButton.SuperTip = SuperToolTip4
        '
        'IndexButton
        '
        Me.IndexButton.Caption = StringLookup.a(1663593945)
        Me.IndexButton.Id = 90
        Me.IndexButton.LargeImageIndex = 44
        Me.IndexButton.Name = StringLookup.a(1663645146)
        ToolTipTitleItem9.Text = StringLookup.a(1663593945)
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = StringLookup.a(1663593921)
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = StringLookup.a(1663657094)
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.IndexButton.SuperTip = SuperToolTip5
        '
        'ImportButton
        '
        Me.ImportButton.Caption = StringLookup.a(1663594036)
        Me.ImportButton.Id = 67
        Me.ImportButton.LargeImageIndex = 31
        Me.ImportButton.Name = StringLookup.a(1663594072)
        '
        'SaveButton
        '
        Me.SaveButton.Caption = StringLookup.a(1663594104)
        Me.SaveButton.Id = 53
        Me.SaveButton.LargeImageIndex = 17
        Me.SaveButton.Name = StringLookup.a(1663594084)
        '
        'SettingsButton
        '
        Me.SettingsButton.Caption = StringLookup.a(1663594118)
        Me.SettingsButton.Id = 62
        Me.SettingsButton.LargeImageIndex = 29
        Me.SettingsButton.Name = StringLookup.a(1663594145)
        '
        'ReportButton
        '
        Me.ReportButton.Caption = StringLookup.a(1663594181)
        Me.ReportButton.Id = 55
        Me.ReportButton.LargeImageIndex = 23
        Me.ReportButton.Name = StringLookup.a(1663594221)
        '
        'HelpButton
        '
        Me.HelpButton.Caption = StringLookup.a(1663594248)
        Me.HelpButton.Id = 63
        Me.HelpButton.LargeImageIndex = 27
        Me.HelpButton.Name = StringLookup.a(1663594294)
        '
        'SearchButton
        '
        Me.SearchButton.Caption = StringLookup.a(1663594330)
        Me.SearchButton.Enabled = False
        Me.SearchButton.Id = 59
        Me.SearchButton.LargeImageIndex = 27
        Me.SearchButton.Name = StringLookup.a(1663594309)
        Me.SearchButton.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'RefreshButton
        '
        Me.RefreshButton.Caption = StringLookup.a(1663594181)
        Me.RefreshButton.Enabled = False
        Me.RefreshButton.Id = 52
        Me.RefreshButton.LargeImageIndex = 22
        Me.RefreshButton.Name = StringLookup.a(1663594395)
        Me.RefreshButton.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInCustomizing
        '
        'EditButton
        '
        Me.EditButton.Caption = StringLookup.a(1663594431)
        Me.EditButton.Enabled = False
        Me.EditButton.Id = 54
        Me.EditButton.LargeImageIndex = 4
        Me.EditButton.Name = StringLookup.a(1663594407)
        Me.EditButton.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInCustomizing
        '
        'ToolsPage
        '
        Me.ToolsPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.ToolsGroup})
        Me.ToolsPage.Name = StringLookup.a(1663642652)
        Me.ToolsPage.Text = StringLookup.a(1663635968)
        '
        'ToolsGroup
        '
        Me.ToolsGroup.ItemLinks.Add(Me.ToolsButton, True)
        Me.ToolsGroup.ItemLinks.Add(Me.ContentsButton)
        Me.ToolsGroup.ItemLinks.Add(Me.LogoutButton)
        Me.ToolsGroup.ItemLinks.Add(Me.RestoreButton)
        Me.ToolsGroup.ItemLinks.Add(Me.MinimizeButton)
        Me.ToolsGroup.ItemLinks.Add(Me.AboutButton, True)
        Me.ToolsGroup.ItemLinks.Add(Me.LoginButton)
        Me.ToolsGroup.ItemLinks.Add(Me.RestoreWindowButton)
        Me.ToolsGroup.Name = StringLookup.a(1663642638)
        Me.ToolsGroup.Text = StringLookup.a(1663594437)
        '
        'ToolsButton
        '
        Me.ToolsButton.Caption = StringLookup.a(1663665492)
        Me.ToolsButton.Id = 64
        Me.ToolsButton.LargeImageIndex = 30
        Me.ToolsButton.Name = StringLookup.a(1663594487)
        ToolTipTitleItem11.Text = StringLookup.a(1663665492)
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = StringLookup.a(1663592470)
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = StringLookup.a(1663657094)
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.ToolsButton.SuperTip = SuperToolTip6
        '
        'ContentsButton
        '
        Me.ContentsButton.Caption = StringLookup.a(1663675925)
        Me.ContentsButton.Id = 89
        Me.ContentsButton.LargeImageIndex = 30
        Me.ContentsButton.Name = StringLookup.a(1663592531)
        ToolTipTitleItem13.Text = StringLookup.a(1663675925)
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = StringLookup.a(1663592561)
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = StringLookup.a(1663657094)
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.ContentsButton.SuperTip = SuperToolTip7
        '
        'LogoutButton
        '
        Me.LogoutButton.Caption = StringLookup.a(1663592613)
        Me.LogoutButton.Id = 74
        Me.LogoutButton.LargeImageIndex = 36
        Me.LogoutButton.Name = StringLookup.a(1663592645)
        ToolTipTitleItem15.Text = StringLookup.a(1663690981)
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = StringLookup.a(1663592676)
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = StringLookup.a(1663657094)
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem8)
        SuperToolTip8.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.LogoutButton.SuperTip = SuperToolTip8
        '
        'RestoreButton
        '
        Me.RestoreButton.Caption = StringLookup.a(1663592774)
        Me.RestoreButton.Id = 69
        Me.RestoreButton.LargeImageIndex = 34
        Me.RestoreButton.Name = StringLookup.a(1663592809)
        ToolTipTitleItem17.Text = StringLookup.a(1663592854)
        ToolTipItem9.LeftIndent = 6
        ToolTipItem9.Text = StringLookup.a(1663592888)
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = StringLookup.a(1663657094)
        SuperToolTip9.Items.Add(ToolTipTitleItem17)
        SuperToolTip9.Items.Add(ToolTipItem9)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem9)
        SuperToolTip9.Items.Add(ToolTipTitleItem18)
        Me.RestoreButton.SuperTip = SuperToolTip9
        '
        'MinimizeButton
        '
        Me.MinimizeButton.Caption = StringLookup.a(1663592899)
        Me.MinimizeButton.Id = 86
        Me.MinimizeButton.LargeImageIndex = 42
        Me.MinimizeButton.Name = StringLookup.a(1663592941)
        ToolTipTitleItem19.Text = StringLookup.a(1663592899)
        ToolTipItem10.LeftIndent = 6
        ToolTipItem10.Text = StringLookup.a(1663592960)
        ToolTipTitleItem20.LeftIndent = 6
        ToolTipTitleItem20.Text = StringLookup.a(1663657094)
        SuperToolTip10.Items.Add(ToolTipTitleItem19)
        SuperToolTip10.Items.Add(ToolTipItem10)
        SuperToolTip10.Items.Add(ToolTipSeparatorItem10)
        SuperToolTip10.Items.Add(ToolTipTitleItem20)
        Me.MinimizeButton.SuperTip = SuperToolTip10
        '
        'AboutButton
        '
        Me.AboutButton.Caption = StringLookup.a(1663691011)
        Me.AboutButton.Id = 73
        Me.AboutButton.LargeImageIndex = 37
        Me.AboutButton.Name = StringLookup.a(1663593028)
        ToolTipTitleItem21.Text = StringLookup.a(1663593056)
        ToolTipItem11.LeftIndent = 6
        ToolTipItem11.Text = StringLookup.a(1663593105)
        ToolTipTitleItem22.LeftIndent = 6
        ToolTipTitleItem22.Text = StringLookup.a(1663657094)
        SuperToolTip11.Items.Add(ToolTipTitleItem21)
        SuperToolTip11.Items.Add(ToolTipItem11)
        SuperToolTip11.Items.Add(ToolTipSeparatorItem11)
        SuperToolTip11.Items.Add(ToolTipTitleItem22)
        Me.AboutButton.SuperTip = SuperToolTip11
        '
        'LoginButton
        '
        Me.LoginButton.Caption = StringLookup.a(1663691056)
        Me.LoginButton.Id = 75
        Me.LoginButton.LargeImageIndex = 38
        Me.LoginButton.Name = StringLookup.a(1663593161)
        ToolTipTitleItem23.Text = StringLookup.a(1663691056)
        ToolTipItem12.LeftIndent = 6
        ToolTipItem12.Text = StringLookup.a(1663593202)
        ToolTipTitleItem24.LeftIndent = 6
        ToolTipTitleItem24.Text = StringLookup.a(1663657094)
        SuperToolTip12.Items.Add(ToolTipTitleItem23)
        SuperToolTip12.Items.Add(ToolTipItem12)
        SuperToolTip12.Items.Add(ToolTipSeparatorItem12)
        SuperToolTip12.Items.Add(ToolTipTitleItem24)
        Me.LoginButton.SuperTip = SuperToolTip12
        '
        'RestoreWindowButton
        '
        Me.RestoreWindowButton.Caption = StringLookup.a(1663593302)
        Me.RestoreWindowButton.Id = 87
        Me.RestoreWindowButton.LargeImageIndex = 43
        Me.RestoreWindowButton.Name = StringLookup.a(1663593342)
        ToolTipTitleItem25.Text = StringLookup.a(1663593374)
        ToolTipItem13.LeftIndent = 6
        ToolTipItem13.Text = StringLookup.a(1663593350)
        ToolTipTitleItem26.LeftIndent = 6
        ToolTipTitleItem26.Text = StringLookup.a(1663657094)
        SuperToolTip13.Items.Add(ToolTipTitleItem25)
        SuperToolTip13.Items.Add(ToolTipItem13)
        SuperToolTip13.Items.Add(ToolTipSeparatorItem13)
        SuperToolTip13.Items.Add(ToolTipTitleItem26)
        Me.RestoreWindowButton.SuperTip = SuperToolTip13
        '
        'ReportsPage
        '
        Me.ReportsPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.ReportsGroup, Me.WindowPageGroup, Me.ContentsGroup})
        Me.ReportsPage.Name = StringLookup.a(1663591440)
        Me.ReportsPage.Text = StringLookup.a(1663646031)
        '
        'ReportsGroup
        '
        Me.ReportsGroup.ItemLinks.Add(Me.PrintPreviewButton)
        Me.ReportsGroup.ItemLinks.Add(Me.ExportButton)
        Me.ReportsGroup.ItemLinks.Add(Me.BackupButton)
        Me.ReportsGroup.ItemLinks.Add(Me.AboutLinkButton)
        Me.ReportsGroup.Name = StringLookup.a(1663647444)
        Me.ReportsGroup.Text = StringLookup.a(1663591426)
        '
        'PrintPreviewButton
        '
        Me.PrintPreviewButton.Caption = StringLookup.a(1663688450)
        Me.PrintPreviewButton.Id = 71
        Me.PrintPreviewButton.LargeImageIndex = 35
        Me.PrintPreviewButton.Name = StringLookup.a(1663591466)
        ToolTipTitleItem27.Text = StringLookup.a(1663591490)
        ToolTipItem14.LeftIndent = 6
        ToolTipItem14.Text = StringLookup.a(1663591534)
        ToolTipTitleItem28.LeftIndent = 6
        ToolTipTitleItem28.Text = StringLookup.a(1663657094)
        SuperToolTip14.Items.Add(ToolTipTitleItem27)
        SuperToolTip14.Items.Add(ToolTipItem14)
        SuperToolTip14.Items.Add(ToolTipSeparatorItem14)
        SuperToolTip14.Items.Add(ToolTipTitleItem28)
        Me.PrintPreviewButton.SuperTip = SuperToolTip14
        '
        'ExportButton
        '
        Me.ExportButton.Caption = StringLookup.a(1663682769)
        Me.ExportButton.Id = 65
        Me.ExportButton.LargeImageIndex = 32
        Me.ExportButton.Name = StringLookup.a(1663645111)
        ToolTipTitleItem29.Text = StringLookup.a(1663682769)
        ToolTipItem15.LeftIndent = 6
        ToolTipItem15.Text = StringLookup.a(1663591604)
        ToolTipTitleItem30.LeftIndent = 6
        ToolTipTitleItem30.Text = StringLookup.a(1663657094)
        SuperToolTip15.Items.Add(ToolTipTitleItem29)
        SuperToolTip15.Items.Add(ToolTipItem15)
        SuperToolTip15.Items.Add(ToolTipSeparatorItem15)
        SuperToolTip15.Items.Add(ToolTipTitleItem30)
        Me.ExportButton.SuperTip = SuperToolTip15
        '
        'BackupButton
        '
        Me.BackupButton.Caption = StringLookup.a(1663691104)
        Me.BackupButton.Id = 68
        Me.BackupButton.LargeImageIndex = 33
        Me.BackupButton.Name = StringLookup.a(1663591710)
        ToolTipTitleItem31.Text = StringLookup.a(1663691104)
        ToolTipItem16.LeftIndent = 6
        ToolTipItem16.Text = StringLookup.a(1663591732)
        ToolTipTitleItem32.LeftIndent = 6
        ToolTipTitleItem32.Text = StringLookup.a(1663657094)
        SuperToolTip16.Items.Add(ToolTipTitleItem31)
        SuperToolTip16.Items.Add(ToolTipItem16)
        SuperToolTip16.Items.Add(ToolTipSeparatorItem16)
        SuperToolTip16.Items.Add(ToolTipTitleItem32)
        Me.BackupButton.SuperTip = SuperToolTip16
        '
        'AboutLinkButton
        '
        Me.AboutLinkButton.Caption = StringLookup.a(1663591864)
        Me.AboutLinkButton.Id = 104
        Me.AboutLinkButton.LargeImageIndex = 11
        Me.AboutLinkButton.Name = StringLookup.a(1663591846)
        ToolTipTitleItem33.Text = StringLookup.a(1663591885)
        ToolTipItem17.LeftIndent = 6
        ToolTipItem17.Text = StringLookup.a(1663591924)
        ToolTipTitleItem34.LeftIndent = 6
        ToolTipTitleItem34.Text = StringLookup.a(1663657094)
        SuperToolTip17.Items.Add(ToolTipTitleItem33)
        SuperToolTip17.Items.Add(ToolTipItem17)
        SuperToolTip17.Items.Add(ToolTipSeparatorItem17)
        SuperToolTip17.Items.Add(ToolTipTitleItem34)
        Me.AboutLinkButton.SuperTip = SuperToolTip17
        '
        'WindowPageGroup
        '
        Me.WindowPageGroup.ItemLinks.Add(Me.UserButton)
        Me.WindowPageGroup.ItemLinks.Add(Me.TileButton)
        Me.WindowPageGroup.ItemLinks.Add(Me.CascadeButton, True)
        Me.WindowPageGroup.ItemLinks.Add(Me.CloseButton)
        Me.WindowPageGroup.ItemLinks.Add(Me.CloseAllButton)
        Me.WindowPageGroup.ItemLinks.Add(Me.NextWindowButton)
        Me.WindowPageGroup.Name = StringLookup.a(1663645990)
        Me.WindowPageGroup.Text = StringLookup.a(1663591942)
        '
        'UserButton
        '
        Me.UserButton.Caption = StringLookup.a(1663591982)
        Me.UserButton.Id = 77
        Me.UserButton.LargeImageIndex = 39
        Me.UserButton.Name = StringLookup.a(1663592001)
        ToolTipTitleItem35.Text = StringLookup.a(1663591982)
        ToolTipItem18.LeftIndent = 6
        ToolTipItem18.Text = StringLookup.a(1663592045)
        ToolTipTitleItem36.LeftIndent = 6
        ToolTipTitleItem36.Text = StringLookup.a(1663657094)
        SuperToolTip18.Items.Add(ToolTipTitleItem35)
        SuperToolTip18.Items.Add(ToolTipItem18)
        SuperToolTip18.Items.Add(ToolTipSeparatorItem18)
        SuperToolTip18.Items.Add(ToolTipTitleItem36)
        Me.UserButton.SuperTip = SuperToolTip18
        '
        'TileButton
        '
        Me.TileButton.Caption = StringLookup.a(1663592104)
        Me.TileButton.Id = 79
        Me.TileButton.LargeImageIndex = 39
        Me.TileButton.Name = StringLookup.a(1663592138)
        ToolTipTitleItem37.Text = StringLookup.a(1663592104)
        ToolTipItem19.LeftIndent = 6
        ToolTipItem19.Text = StringLookup.a(1663592183)
        ToolTipTitleItem38.LeftIndent = 6
        ToolTipTitleItem38.Text = StringLookup.a(1663657094)
        SuperToolTip19.Items.Add(ToolTipTitleItem37)
        SuperToolTip19.Items.Add(ToolTipItem19)
        SuperToolTip19.Items.Add(ToolTipSeparatorItem19)
        SuperToolTip19.Items.Add(ToolTipTitleItem38)
        Me.TileButton.SuperTip = SuperToolTip19
        '
        'CascadeButton
        '
        Me.CascadeButton.Caption = StringLookup.a(1663592245)
        Me.CascadeButton.Id = 78
        Me.CascadeButton.LargeImageIndex = 39
        Me.CascadeButton.Name = StringLookup.a(1663592265)
        ToolTipTitleItem39.Text = StringLookup.a(1663592245)
        ToolTipItem20.LeftIndent = 6
        ToolTipItem20.Text = StringLookup.a(1663592308)
        ToolTipTitleItem40.LeftIndent = 6
        ToolTipTitleItem40.Text = StringLookup.a(1663657094)
        SuperToolTip20.Items.Add(ToolTipTitleItem39)
        SuperToolTip20.Items.Add(ToolTipItem20)
        SuperToolTip20.Items.Add(ToolTipSeparatorItem20)
        SuperToolTip20.Items.Add(ToolTipTitleItem40)
        Me.CascadeButton.SuperTip = SuperToolTip20
        '
        'CloseButton
        '
        Me.CloseButton.Caption = StringLookup.a(1663592373)
        Me.CloseButton.Id = 80
        Me.CloseButton.LargeImageIndex = 39
        Me.CloseButton.Name = StringLookup.a(1663592387)
        ToolTipTitleItem41.Text = StringLookup.a(1663592420)
        ToolTipItem21.LeftIndent = 6
        ToolTipItem21.Text = StringLookup.a(1663590450)
        ToolTipTitleItem42.LeftIndent = 6
        ToolTipTitleItem42.Text = StringLookup.a(1663657094)
        SuperToolTip21.Items.Add(ToolTipTitleItem41)
        SuperToolTip21.Items.Add(ToolTipItem21)
        SuperToolTip21.Items.Add(ToolTipSeparatorItem21)
        SuperToolTip21.Items.Add(ToolTipTitleItem42)
        Me.CloseButton.SuperTip = SuperToolTip21
        '
        'CloseAllButton
        '
        Me.CloseAllButton.Caption = StringLookup.a(1663590522)
        Me.CloseAllButton.Id = 81
        Me.CloseAllButton.LargeImageIndex = 39
        Me.CloseAllButton.Name = StringLookup.a(1663590559)
        ToolTipTitleItem43.Text = StringLookup.a(1663590522)
        ToolTipItem22.LeftIndent = 6
        ToolTipItem22.Text = StringLookup.a(1663590589)
        ToolTipTitleItem44.LeftIndent = 6
        ToolTipTitleItem44.Text = StringLookup.a(1663657094)
        SuperToolTip22.Items.Add(ToolTipTitleItem43)
        SuperToolTip22.Items.Add(ToolTipItem22)
        SuperToolTip22.Items.Add(ToolTipSeparatorItem22)
        SuperToolTip22.Items.Add(ToolTipTitleItem44)
        Me.CloseAllButton.SuperTip = SuperToolTip22
        '
        'NextWindowButton
        '
        Me.NextWindowButton.Caption = StringLookup.a(1663590653)
        Me.NextWindowButton.Id = 82
        Me.NextWindowButton.LargeImageIndex = 39
        Me.NextWindowButton.Name = StringLookup.a(1663590664)
        ToolTipTitleItem45.Text = StringLookup.a(1663590689)
        ToolTipItem23.LeftIndent = 6
        ToolTipItem23.Text = StringLookup.a(1663590780)
        ToolTipTitleItem46.LeftIndent = 6
        ToolTipTitleItem46.Text = StringLookup.a(1663657094)
        SuperToolTip23.Items.Add(ToolTipTitleItem45)
        SuperToolTip23.Items.Add(ToolTipItem23)
        SuperToolTip23.Items.Add(ToolTipSeparatorItem23)
        SuperToolTip23.Items.Add(ToolTipTitleItem46)
        Me.NextWindowButton.SuperTip = SuperToolTip23
        '
        'ContentsGroup
        '
        Me.ContentsGroup.ItemLinks.Add(Me.ToggleButton)
        Me.ContentsGroup.Name = StringLookup.a(1663590846)
        Me.ContentsGroup.Text = StringLookup.a(1663590867)
        '
        'ToggleButton
        '
        Me.ToggleButton.Caption = StringLookup.a(1663590867)
        Me.ToggleButton.Id = 88
        Me.ToggleButton.LargeImageIndex = 16
        Me.ToggleButton.Name = StringLookup.a(1663590855)
        ToolTipTitleItem47.Text = StringLookup.a(1663590867)
        ToolTipItem24.LeftIndent = 6
        ToolTipItem24.Text = StringLookup.a(1663590886)
        ToolTipTitleItem48.LeftIndent = 6
        ToolTipTitleItem48.Text = StringLookup.a(1663657094)
        SuperToolTip24.Items.Add(ToolTipTitleItem47)
        SuperToolTip24.Items.Add(ToolTipItem24)
        SuperToolTip24.Items.Add(ToolTipSeparatorItem24)
        SuperToolTip24.Items.Add(ToolTipTitleItem48)
        Me.ToggleButton.SuperTip = SuperToolTip24
        '
        'PreviousWindowButton
        '
        Me.PreviousWindowButton.Caption = StringLookup.a(1663591002)
        Me.PreviousWindowButton.Id = 83
        Me.PreviousWindowButton.Name = StringLookup.a(1663590999)
        '
        'ContextMenu
        '
        Me.ContextMenu.ItemLinks.Add(Me.FileSubItem)
        Me.ContextMenu.ItemLinks.Add(Me.ReportSubItem)
        Me.ContextMenu.ItemLinks.Add(Me.OptionSubItem)
        Me.ContextMenu.ItemLinks.Add(Me.WindowSubItem)
        Me.ContextMenu.Name = StringLookup.a(1663591026)
        Me.ContextMenu.Ribbon = Me.RibbonControl
        '
        'FileSubItem
        '
        Me.FileSubItem.Caption = StringLookup.a(1663591013)
        Me.FileSubItem.Id = 95
        Me.FileSubItem.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.EditSubItem), New DevExpress.XtraBars.LinkPersistInfo(Me.ViewSubItem), New DevExpress.XtraBars.LinkPersistInfo(Me.DataSubItem)})
        Me.FileSubItem.Name = StringLookup.a(1663582832)
        '
        'EditSubItem
        '
        Me.EditSubItem.Caption = StringLookup.a(1663591062)
        Me.EditSubItem.Id = 103
        Me.EditSubItem.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ExitButton, StringLookup.a(1663591089)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ExportButton, StringLookup.a(1663591120)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BackupButton, StringLookup.a(1663591108))})
        Me.EditSubItem.Name = StringLookup.a(1663591192)
        '
        'ViewSubItem
        '
        Me.ViewSubItem.Caption = StringLookup.a(1663591178)
        Me.ViewSubItem.Id = 101
        Me.ViewSubItem.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ExitButton, StringLookup.a(1663591089)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ExportButton, StringLookup.a(1663591120)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.CascadeButton, StringLookup.a(1663591223)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.UserButton, StringLookup.a(1663591246)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.TileButton, StringLookup.a(1663591268)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.CloseButton, StringLookup.a(1663591357)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.CloseAllButton, StringLookup.a(1663591374)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.NextWindowButton, StringLookup.a(1663591398))})
        Me.ViewSubItem.Name = StringLookup.a(1663597611)
        '
        'DataSubItem
        '
        Me.DataSubItem.Caption = StringLookup.a(1663597661)
        Me.DataSubItem.Id = 102
        Me.DataSubItem.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.AboutLinkButton), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ToggleButton, StringLookup.a(1663597688))})
        Me.DataSubItem.Name = StringLookup.a(1663597720)
        '
        'ReportSubItem
        '
        Me.ReportSubItem.Caption = StringLookup.a(1663597706)
        Me.ReportSubItem.Id = 97
        Me.ReportSubItem.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.LanguageSubItem)})
        Me.ReportSubItem.Name = StringLookup.a(1663597754)
        '
        'LanguageSubItem
        '
        Me.LanguageSubItem.Caption = StringLookup.a(1663597740)
        Me.LanguageSubItem.Id = 123
        Me.LanguageSubItem.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.SearchButton, StringLookup.a(1663597787)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ContentsButton, StringLookup.a(1663597817)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.LogoutButton, StringLookup.a(1663597793)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.AboutButton, StringLookup.a(1663597826)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.MinimizeButton, StringLookup.a(1663597878)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.RestoreWindowButton, StringLookup.a(1663597911))})
        Me.LanguageSubItem.Name = StringLookup.a(1663597938)
        '
        'OptionSubItem
        '
        Me.OptionSubItem.Caption = StringLookup.a(1663633135)
        Me.OptionSubItem.Id = 98
        Me.OptionSubItem.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.LoginButton, StringLookup.a(1663597924))})
        Me.OptionSubItem.Name = StringLookup.a(1663597967)
        '
        'WindowSubItem
        '
        Me.WindowSubItem.Caption = StringLookup.a(1663587109)
        Me.WindowSubItem.Id = 99
        Me.WindowSubItem.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.FileButton, StringLookup.a(1663598001)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.MaximizeButton, StringLookup.a(1663598035)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ArrangeButton, StringLookup.a(1663598059)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.SupportButton, StringLookup.a(1663598095)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.IndexButton, StringLookup.a(1663598125))})
        Me.WindowSubItem.Name = StringLookup.a(1663598155)
        '
        'StatusButton
        '
        Me.StatusButton.Caption = StringLookup.a(1663598205)
        Me.StatusButton.Id = 91
        Me.StatusButton.Name = StringLookup.a(1663582751)
        '
        'ExtraButton
        '
        Me.ExtraButton.Id = 96
        Me.ExtraButton.Name = StringLookup.a(1663598177)
        '
        'HelpSubItem
        '
        Me.HelpSubItem.Caption = StringLookup.a(1663598228)
        Me.HelpSubItem.Id = 100
        Me.HelpSubItem.Name = StringLookup.a(1663598256)
        '
        'MainRibbonForm
        '
        Me.Appearance.Image = CType(resources.GetObject(StringLookup.a(1663598242)), System.Drawing.Image)
        Me.Appearance.Options.UseImage = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(1076, 524)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = StringLookup.a(1663598276)
        Me.Text = StringLookup.a(1663598327)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainApplicationMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ContextMenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FileButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents HomePage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents HomeGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents PrintButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ExitButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RefreshButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SaveButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents EditButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ReportButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SearchButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SettingsButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents HelpButton As DevExpress.XtraBars.BarButtonItem
    Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager
    Friend WithEvents ToolsPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents ToolsGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ToolsButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ReportsPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents ReportsGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ExportButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ImportButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BackupButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RestoreButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PrintPreviewButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents AboutButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LogoutButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LoginButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents UserButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents WindowPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents CascadeButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents TileButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents CloseButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents CloseAllButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents NextWindowButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PreviousWindowButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ArrangeButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents MaximizeButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents MinimizeButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RestoreWindowButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ToggleButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ContentsGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ContentsButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents IndexButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ContextMenu As DevExpress.XtraBars.PopupMenu
    Friend WithEvents StatusButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents FileSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents EditSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents ViewSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents DataSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents ReportSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents OptionSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents WindowSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents ExtraButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents HelpSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents AboutLinkButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LanguageSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents SupportButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents StatusGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup

End Class
