<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RibbonMainForm
    Inherits LORVAVEX.MINETRA.WinForms.MinetraMainMenuRibbonMDIForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RibbonMainForm))
        Me.GeneralConfigBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ImportExcelBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPage2 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.CHKBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.FillBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.gMaestraBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup5 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItem11 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem2 = New DevExpress.XtraBars.BarButtonItem()
        Me.DownloadCFDIBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PendienteEnvioBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RecibosFaltantesBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.GeneradosBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ImportacionRecibosBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RecibosGeneradosBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.CanceladosBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.GeneralImportBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ImpoertTXTBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.nComprobantesBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.AdjunrarRPTBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.GroupComprobantesBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BitacoraBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ResumenBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.NoAccountingBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPage3 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ConfiguracionGeneralBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.CatalogoAgrucacionBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem4 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup4 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ClientesBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ProductBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.eSupplierBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ProductSupplierBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.TrabajadorBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ProductosTrabajadorBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RestriccionesRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RestriccionesBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.FillBooksBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PopupMenu1 = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.BarSubItem1 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem8 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem6 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem7 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem2 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem9 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem3 = New DevExpress.XtraBars.BarSubItem()
        Me.BarSubItem4 = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem3 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem5 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarSubItem5 = New DevExpress.XtraBars.BarSubItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainApplicationMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonDropDownControl = Me.PopupMenu1
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.CHKBarButtonItem, Me.ImportExcelBarButtonItem, Me.GeneralConfigBarButtonItem, Me.RecibosGeneradosBarButtonItem, Me.PendienteEnvioBarButtonItem, Me.CanceladosBarButtonItem, Me.GeneradosBarButtonItem, Me.ImportacionRecibosBarButtonItem, Me.RecibosFaltantesBarButtonItem, Me.BarButtonItem, Me.GeneralImportBarButtonItem, Me.BarButtonItem1, Me.DownloadCFDIBarButtonItem, Me.CatalogoAgrucacionBarButtonItem, Me.AdjunrarRPTBarButtonItem, Me.ConfiguracionGeneralBarButtonItem, Me.BitacoraBarButtonItem, Me.nComprobantesBarButtonItem, Me.ResumenBarButtonItem, Me.ClientesBarButtonItem, Me.eSupplierBarButtonItem, Me.ProductBarButtonItem, Me.ProductSupplierBarButtonItem, Me.TrabajadorBarButtonItem, Me.ProductosTrabajadorBarButtonItem, Me.FillBooksBarButtonItem, Me.FillBarButtonItem, Me.gMaestraBarButtonItem, Me.GroupComprobantesBarButtonItem, Me.NoAccountingBarButtonItem, Me.RestriccionesBarButtonItem, Me.ImpoertTXTBarButtonItem, Me.BarButtonItem2, Me.BarButtonItem3, Me.BarSubItem1, Me.BarButtonItem5, Me.BarSubItem2, Me.BarSubItem3, Me.BarSubItem4, Me.BarSubItem5, Me.BarSubItem6, Me.BarSubItem7, Me.BarSubItem8, Me.BarButtonItem4, Me.BarSubItem9, Me.BarButtonItem11})
        Me.RibbonControl.MaxItemId = 132
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1, Me.RibbonPage3, Me.RibbonPage2})
        Me.RibbonControl.Size = New System.Drawing.Size(1076, 144)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'LargeImage
        '
        Me.LargeImage.ImageStream = CType(resources.GetObject("LargeImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImage.Images.SetKeyName(0, "Documents New_32x32.png")
        Me.LargeImage.Images.SetKeyName(1, "Documents Timestamp_32x32.png")
        Me.LargeImage.Images.SetKeyName(2, "Documents Check Out_32x32.png")
        Me.LargeImage.Images.SetKeyName(3, "Documents Check_32x32.png")
        Me.LargeImage.Images.SetKeyName(4, "Documents Delete_32x32.png")
        Me.LargeImage.Images.SetKeyName(5, "Perspective Save Configuration_32x32.png")
        Me.LargeImage.Images.SetKeyName(6, "Group_32x32.png")
        Me.LargeImage.Images.SetKeyName(7, "Shipping 2.png")
        Me.LargeImage.Images.SetKeyName(8, "Software.png")
        Me.LargeImage.Images.SetKeyName(9, "Bank 2 Add_32x32.png")
        Me.LargeImage.Images.SetKeyName(10, "Building_32x32.png")
        Me.LargeImage.Images.SetKeyName(11, "Graphic-Design_32x32.png")
        Me.LargeImage.Images.SetKeyName(12, "Industrial_32x32.png")
        Me.LargeImage.Images.SetKeyName(13, "Industrial-2_32x32.png")
        Me.LargeImage.Images.SetKeyName(14, "Mathematics_32x32.png")
        Me.LargeImage.Images.SetKeyName(15, "Printing-and-Publishing_32x32.png")
        Me.LargeImage.Images.SetKeyName(16, "Security_32x32.png")
        Me.LargeImage.Images.SetKeyName(17, "Mail List.png")
        Me.LargeImage.Images.SetKeyName(18, "Logout.png")
        Me.LargeImage.Images.SetKeyName(19, "Check Book.png")
        Me.LargeImage.Images.SetKeyName(20, "confg_32.png")
        Me.LargeImage.Images.SetKeyName(21, "1385707681_gnome-mime-application-vnd.ms-excel.png")
        Me.LargeImage.Images.SetKeyName(22, "1383956585_stamp.png")
        Me.LargeImage.Images.SetKeyName(23, "1383628480_view_text.png")
        Me.LargeImage.Images.SetKeyName(24, "1391226390_Gnome-Edit-Clear-64.png")
        Me.LargeImage.Images.SetKeyName(25, "qrcode-feat.png")
        Me.LargeImage.Images.SetKeyName(26, "1396676845_xml.png")
        Me.LargeImage.Images.SetKeyName(27, "xml.png")
        Me.LargeImage.Images.SetKeyName(28, "Cleaner.png")
        Me.LargeImage.Images.SetKeyName(29, "1398470176_button-synchronize_red.png")
        Me.LargeImage.Images.SetKeyName(30, "Drive-Cloud-icon.png")
        Me.LargeImage.Images.SetKeyName(31, "1412801653_download.png")
        Me.LargeImage.Images.SetKeyName(32, "Company-icon2.png")
        Me.LargeImage.Images.SetKeyName(33, "content-tree-icon.png")
        Me.LargeImage.Images.SetKeyName(34, "RPT.png")
        Me.LargeImage.Images.SetKeyName(35, "engranaje-hi.png")
        Me.LargeImage.Images.SetKeyName(36, "Cloud.png")
        Me.LargeImage.Images.SetKeyName(37, "Bitacora.png")
        Me.LargeImage.Images.SetKeyName(38, "Chart.png")
        Me.LargeImage.Images.SetKeyName(39, "Order.png")
        Me.LargeImage.Images.SetKeyName(40, "database.png")
        Me.LargeImage.Images.SetKeyName(41, "1420607178_invoice.png")
        Me.LargeImage.Images.SetKeyName(42, "1 Normal Paper Box.png")
        Me.LargeImage.Images.SetKeyName(43, "accounting_icon.jpg")
        Me.LargeImage.Images.SetKeyName(44, "1407447721_advance_search.png")
        '
        'SmallImageStatus
        '
        Me.SmallImageStatus.ImageStream = CType(resources.GetObject("SmallImageStatus.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageStatus.Images.SetKeyName(0, "User 3_12x12.png")
        Me.SmallImageStatus.Images.SetKeyName(1, "Software.png")
        Me.SmallImageStatus.Images.SetKeyName(2, "Window.png")
        Me.SmallImageStatus.Images.SetKeyName(3, "Symbol New.png")
        Me.SmallImageStatus.Images.SetKeyName(4, "Symbol Information 2.png")
        Me.SmallImageStatus.Images.SetKeyName(5, "Email Edit 2.png")
        Me.SmallImageStatus.Images.SetKeyName(6, "Flag.png")
        Me.SmallImageStatus.Images.SetKeyName(7, "1 Normal Paper Box.png")
        '
        'XtraMinetraToolBar1
        '
        Me.XtraMinetraToolBar1.Location = New System.Drawing.Point(1029, 144)
        Me.XtraMinetraToolBar1.Size = New System.Drawing.Size(47, 349)
        '
        'GeneralConfigBarButtonItem
        '
        Me.GeneralConfigBarButtonItem.Caption = "Configuracion General"
        Me.GeneralConfigBarButtonItem.Id = 51
        Me.GeneralConfigBarButtonItem.LargeImageIndex = 20
        Me.GeneralConfigBarButtonItem.Name = "GeneralConfigBarButtonItem"
        '
        'ImportExcelBarButtonItem
        '
        Me.ImportExcelBarButtonItem.Caption = "Importacion de recibos"
        Me.ImportExcelBarButtonItem.Id = 50
        Me.ImportExcelBarButtonItem.LargeImageIndex = 21
        Me.ImportExcelBarButtonItem.Name = "ImportExcelBarButtonItem"
        '
        'RibbonPage2
        '
        Me.RibbonPage2.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup2, Me.RibbonPageGroup5})
        Me.RibbonPage2.Name = "RibbonPage2"
        Me.RibbonPage2.Text = "Procesos"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.CHKBarButtonItem)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.FillBarButtonItem, True)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.gMaestraBarButtonItem)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "CHK"
        '
        'CHKBarButtonItem
        '
        Me.CHKBarButtonItem.Caption = "Verificacion de Tablas"
        Me.CHKBarButtonItem.Id = 49
        Me.CHKBarButtonItem.LargeImageIndex = 7
        Me.CHKBarButtonItem.Name = "CHKBarButtonItem"
        ToolTipTitleItem1.Text = "Verificación de tablas"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Verifica y actualiza las tablas de Guardata"
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "RalleNia"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.CHKBarButtonItem.SuperTip = SuperToolTip1
        '
        'FillBarButtonItem
        '
        Me.FillBarButtonItem.Caption = "Llenar books adicionales"
        Me.FillBarButtonItem.Id = 84
        Me.FillBarButtonItem.LargeImageIndex = 40
        Me.FillBarButtonItem.Name = "FillBarButtonItem"
        ToolTipTitleItem3.Text = "Llenar books adicionales"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Esta opción ejecuta un proceso que llena los books de clientes,proveedores,produc" & _
    "tos, recibos con la información de la tabla gMaestra."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "RalleNia"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.FillBarButtonItem.SuperTip = SuperToolTip2
        '
        'gMaestraBarButtonItem
        '
        Me.gMaestraBarButtonItem.Caption = "Verificar gMaestra_ReciboNet"
        Me.gMaestraBarButtonItem.Id = 85
        Me.gMaestraBarButtonItem.LargeImageIndex = 41
        Me.gMaestraBarButtonItem.Name = "gMaestraBarButtonItem"
        ToolTipTitleItem5.Text = "Verificar gMaestra_ReciboNet"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Importa todos Recibos de Nómina que encuentre en las tablas de ReciboNet a las ta" & _
    "blas de Guardata."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "RalleNia"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.gMaestraBarButtonItem.SuperTip = SuperToolTip3
        '
        'RibbonPageGroup5
        '
        Me.RibbonPageGroup5.ItemLinks.Add(Me.BarButtonItem11)
        Me.RibbonPageGroup5.ItemLinks.Add(Me.BarButtonItem2)
        Me.RibbonPageGroup5.Name = "RibbonPageGroup5"
        Me.RibbonPageGroup5.Text = "Utilerias"
        '
        'BarButtonItem11
        '
        Me.BarButtonItem11.Caption = "Ayuda de Procesos"
        Me.BarButtonItem11.Id = 131
        Me.BarButtonItem11.LargeImageIndex = 8
        Me.BarButtonItem11.Name = "BarButtonItem11"
        ToolTipTitleItem7.Text = "Ayuda de procesos"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Permite la ejecución de algunos procesos."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "RalleNia"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.BarButtonItem11.SuperTip = SuperToolTip4
        '
        'BarButtonItem2
        '
        Me.BarButtonItem2.Caption = "Parámetros en uso"
        Me.BarButtonItem2.Id = 90
        Me.BarButtonItem2.LargeImageIndex = 44
        Me.BarButtonItem2.Name = "BarButtonItem2"
        ToolTipTitleItem9.Text = "Parámetros en uso"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Esta opción permite visualizar los comprobantes que estan en uso por Guardata."
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "RalleNia"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.BarButtonItem2.SuperTip = SuperToolTip5
        '
        'DownloadCFDIBarButtonItem
        '
        Me.DownloadCFDIBarButtonItem.Caption = "Descargar CFD"
        Me.DownloadCFDIBarButtonItem.Id = 67
        Me.DownloadCFDIBarButtonItem.LargeImageIndex = 31
        Me.DownloadCFDIBarButtonItem.Name = "DownloadCFDIBarButtonItem"
        '
        'PendienteEnvioBarButtonItem
        '
        Me.PendienteEnvioBarButtonItem.Caption = "Pendientes por enviar"
        Me.PendienteEnvioBarButtonItem.Id = 53
        Me.PendienteEnvioBarButtonItem.LargeImageIndex = 17
        Me.PendienteEnvioBarButtonItem.Name = "PendienteEnvioBarButtonItem"
        '
        'RecibosFaltantesBarButtonItem
        '
        Me.RecibosFaltantesBarButtonItem.Caption = "Recibos Cancelados"
        Me.RecibosFaltantesBarButtonItem.Id = 62
        Me.RecibosFaltantesBarButtonItem.LargeImageIndex = 29
        Me.RecibosFaltantesBarButtonItem.Name = "RecibosFaltantesBarButtonItem"
        '
        'GeneradosBarButtonItem
        '
        Me.GeneradosBarButtonItem.Caption = "Recibos Generados"
        Me.GeneradosBarButtonItem.Id = 55
        Me.GeneradosBarButtonItem.LargeImageIndex = 23
        Me.GeneradosBarButtonItem.Name = "GeneradosBarButtonItem"
        '
        'BarButtonItem
        '
        Me.BarButtonItem.Caption = "Importacion de recibos2"
        Me.BarButtonItem.Id = 63
        Me.BarButtonItem.LargeImageIndex = 27
        Me.BarButtonItem.Name = "BarButtonItem"
        '
        'ImportacionRecibosBarButtonItem
        '
        Me.ImportacionRecibosBarButtonItem.Caption = "Importacion de XML"
        Me.ImportacionRecibosBarButtonItem.Enabled = False
        Me.ImportacionRecibosBarButtonItem.Id = 59
        Me.ImportacionRecibosBarButtonItem.LargeImageIndex = 27
        Me.ImportacionRecibosBarButtonItem.Name = "ImportacionRecibosBarButtonItem"
        Me.ImportacionRecibosBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'RecibosGeneradosBarButtonItem
        '
        Me.RecibosGeneradosBarButtonItem.Caption = "Recibos Generados"
        Me.RecibosGeneradosBarButtonItem.Enabled = False
        Me.RecibosGeneradosBarButtonItem.Id = 52
        Me.RecibosGeneradosBarButtonItem.LargeImageIndex = 22
        Me.RecibosGeneradosBarButtonItem.Name = "RecibosGeneradosBarButtonItem"
        Me.RecibosGeneradosBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInCustomizing
        '
        'CanceladosBarButtonItem
        '
        Me.CanceladosBarButtonItem.Caption = "Recibos Cancelado"
        Me.CanceladosBarButtonItem.Enabled = False
        Me.CanceladosBarButtonItem.Id = 54
        Me.CanceladosBarButtonItem.LargeImageIndex = 4
        Me.CanceladosBarButtonItem.Name = "CanceladosBarButtonItem"
        Me.CanceladosBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInCustomizing
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "General"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.GeneralImportBarButtonItem, True)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ImpoertTXTBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.nComprobantesBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.AdjunrarRPTBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.GroupComprobantesBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BitacoraBarButtonItem, True)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ResumenBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.NoAccountingBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Formularios"
        '
        'GeneralImportBarButtonItem
        '
        Me.GeneralImportBarButtonItem.Caption = "Importar xml"
        Me.GeneralImportBarButtonItem.Id = 64
        Me.GeneralImportBarButtonItem.LargeImageIndex = 30
        Me.GeneralImportBarButtonItem.Name = "GeneralImportBarButtonItem"
        ToolTipTitleItem11.Text = "Importar xml"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Permite importar comprobantes desde archivos de xml."
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "RalleNia"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.GeneralImportBarButtonItem.SuperTip = SuperToolTip6
        '
        'ImpoertTXTBarButtonItem
        '
        Me.ImpoertTXTBarButtonItem.Caption = "Importar txt"
        Me.ImpoertTXTBarButtonItem.Id = 89
        Me.ImpoertTXTBarButtonItem.LargeImageIndex = 30
        Me.ImpoertTXTBarButtonItem.Name = "ImpoertTXTBarButtonItem"
        ToolTipTitleItem13.Text = "Importar txt"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "Esta opción permite importar comprobantes desde un archivo de texto (Layout)."
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = "RalleNia"
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.ImpoertTXTBarButtonItem.SuperTip = SuperToolTip7
        '
        'nComprobantesBarButtonItem
        '
        Me.nComprobantesBarButtonItem.Caption = "Comprobantes importados *"
        Me.nComprobantesBarButtonItem.Id = 74
        Me.nComprobantesBarButtonItem.LargeImageIndex = 36
        Me.nComprobantesBarButtonItem.Name = "nComprobantesBarButtonItem"
        ToolTipTitleItem15.Text = "Comprobantes importados"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "Esta opción abre un formulario que permite visualizar por mes, los comprobantes i" & _
    "mportados."
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "RalleNia"
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem8)
        SuperToolTip8.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.nComprobantesBarButtonItem.SuperTip = SuperToolTip8
        '
        'AdjunrarRPTBarButtonItem
        '
        Me.AdjunrarRPTBarButtonItem.Caption = "Agrgar RPT"
        Me.AdjunrarRPTBarButtonItem.Id = 69
        Me.AdjunrarRPTBarButtonItem.LargeImageIndex = 34
        Me.AdjunrarRPTBarButtonItem.Name = "AdjunrarRPTBarButtonItem"
        ToolTipTitleItem17.Text = "Agregar RPT"
        ToolTipItem9.LeftIndent = 6
        ToolTipItem9.Text = "Permite la configuración de formatos de impresión."
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = "RalleNia"
        SuperToolTip9.Items.Add(ToolTipTitleItem17)
        SuperToolTip9.Items.Add(ToolTipItem9)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem9)
        SuperToolTip9.Items.Add(ToolTipTitleItem18)
        Me.AdjunrarRPTBarButtonItem.SuperTip = SuperToolTip9
        '
        'GroupComprobantesBarButtonItem
        '
        Me.GroupComprobantesBarButtonItem.Caption = "Grupos Comprobantes"
        Me.GroupComprobantesBarButtonItem.Id = 86
        Me.GroupComprobantesBarButtonItem.LargeImageIndex = 42
        Me.GroupComprobantesBarButtonItem.Name = "GroupComprobantesBarButtonItem"
        ToolTipTitleItem19.Text = "Grupos Comprobantes"
        ToolTipItem10.LeftIndent = 6
        ToolTipItem10.Text = "Muestra los grupos de comprobantes en un periodo determinado."
        ToolTipTitleItem20.LeftIndent = 6
        ToolTipTitleItem20.Text = "RalleNia"
        SuperToolTip10.Items.Add(ToolTipTitleItem19)
        SuperToolTip10.Items.Add(ToolTipItem10)
        SuperToolTip10.Items.Add(ToolTipSeparatorItem10)
        SuperToolTip10.Items.Add(ToolTipTitleItem20)
        Me.GroupComprobantesBarButtonItem.SuperTip = SuperToolTip10
        '
        'BitacoraBarButtonItem
        '
        Me.BitacoraBarButtonItem.Caption = "Bitacora"
        Me.BitacoraBarButtonItem.Id = 73
        Me.BitacoraBarButtonItem.LargeImageIndex = 37
        Me.BitacoraBarButtonItem.Name = "BitacoraBarButtonItem"
        ToolTipTitleItem21.Text = "Bitácora"
        ToolTipItem11.LeftIndent = 6
        ToolTipItem11.Text = "Permite visualizar los eventos realizados en el sistema Guardata."
        ToolTipTitleItem22.LeftIndent = 6
        ToolTipTitleItem22.Text = "RalleNia"
        SuperToolTip11.Items.Add(ToolTipTitleItem21)
        SuperToolTip11.Items.Add(ToolTipItem11)
        SuperToolTip11.Items.Add(ToolTipSeparatorItem11)
        SuperToolTip11.Items.Add(ToolTipTitleItem22)
        Me.BitacoraBarButtonItem.SuperTip = SuperToolTip11
        '
        'ResumenBarButtonItem
        '
        Me.ResumenBarButtonItem.Caption = "Resumen anual"
        Me.ResumenBarButtonItem.Id = 75
        Me.ResumenBarButtonItem.LargeImageIndex = 38
        Me.ResumenBarButtonItem.Name = "ResumenBarButtonItem"
        ToolTipTitleItem23.Text = "Resumen anual"
        ToolTipItem12.LeftIndent = 6
        ToolTipItem12.Text = "Permite visualizar informacion de tallada de todos los comprobantes existentes en" & _
    " el sistema."
        ToolTipTitleItem24.LeftIndent = 6
        ToolTipTitleItem24.Text = "RalleNia"
        SuperToolTip12.Items.Add(ToolTipTitleItem23)
        SuperToolTip12.Items.Add(ToolTipItem12)
        SuperToolTip12.Items.Add(ToolTipSeparatorItem12)
        SuperToolTip12.Items.Add(ToolTipTitleItem24)
        Me.ResumenBarButtonItem.SuperTip = SuperToolTip12
        '
        'NoAccountingBarButtonItem
        '
        Me.NoAccountingBarButtonItem.Caption = "No contabilizadas"
        Me.NoAccountingBarButtonItem.Id = 87
        Me.NoAccountingBarButtonItem.LargeImageIndex = 43
        Me.NoAccountingBarButtonItem.Name = "NoAccountingBarButtonItem"
        ToolTipTitleItem25.Text = "No contabilizados"
        ToolTipItem13.LeftIndent = 6
        ToolTipItem13.Text = "Esta opción abre un formulario que muestra por mes los comprobantes que no han si" & _
    "do contabilizados."
        ToolTipTitleItem26.LeftIndent = 6
        ToolTipTitleItem26.Text = "RalleNia"
        SuperToolTip13.Items.Add(ToolTipTitleItem25)
        SuperToolTip13.Items.Add(ToolTipItem13)
        SuperToolTip13.Items.Add(ToolTipSeparatorItem13)
        SuperToolTip13.Items.Add(ToolTipTitleItem26)
        Me.NoAccountingBarButtonItem.SuperTip = SuperToolTip13
        '
        'RibbonPage3
        '
        Me.RibbonPage3.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup3, Me.RibbonPageGroup4, Me.RestriccionesRibbonPageGroup})
        Me.RibbonPage3.Name = "RibbonPage3"
        Me.RibbonPage3.Text = "Configuración"
        '
        'RibbonPageGroup3
        '
        Me.RibbonPageGroup3.ItemLinks.Add(Me.ConfiguracionGeneralBarButtonItem)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.BarButtonItem1)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.CatalogoAgrucacionBarButtonItem)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.BarButtonItem4)
        Me.RibbonPageGroup3.Name = "RibbonPageGroup3"
        Me.RibbonPageGroup3.Text = "Inicia el sistema"
        '
        'ConfiguracionGeneralBarButtonItem
        '
        Me.ConfiguracionGeneralBarButtonItem.Caption = "Configuración General"
        Me.ConfiguracionGeneralBarButtonItem.Id = 71
        Me.ConfiguracionGeneralBarButtonItem.LargeImageIndex = 35
        Me.ConfiguracionGeneralBarButtonItem.Name = "ConfiguracionGeneralBarButtonItem"
        ToolTipTitleItem27.Text = "Configuración general"
        ToolTipItem14.LeftIndent = 6
        ToolTipItem14.Text = "Despliega la configuración general de Guardata."
        ToolTipTitleItem28.LeftIndent = 6
        ToolTipTitleItem28.Text = "RalleNia"
        SuperToolTip14.Items.Add(ToolTipTitleItem27)
        SuperToolTip14.Items.Add(ToolTipItem14)
        SuperToolTip14.Items.Add(ToolTipSeparatorItem14)
        SuperToolTip14.Items.Add(ToolTipTitleItem28)
        Me.ConfiguracionGeneralBarButtonItem.SuperTip = SuperToolTip14
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "Empresas"
        Me.BarButtonItem1.Id = 65
        Me.BarButtonItem1.LargeImageIndex = 32
        Me.BarButtonItem1.Name = "BarButtonItem1"
        ToolTipTitleItem29.Text = "Empresas"
        ToolTipItem15.LeftIndent = 6
        ToolTipItem15.Text = "Mediante esta opción podrá capturar los datos necesarios para registrar la empres" & _
    "a."
        ToolTipTitleItem30.LeftIndent = 6
        ToolTipTitleItem30.Text = "RalleNia"
        SuperToolTip15.Items.Add(ToolTipTitleItem29)
        SuperToolTip15.Items.Add(ToolTipItem15)
        SuperToolTip15.Items.Add(ToolTipSeparatorItem15)
        SuperToolTip15.Items.Add(ToolTipTitleItem30)
        Me.BarButtonItem1.SuperTip = SuperToolTip15
        '
        'CatalogoAgrucacionBarButtonItem
        '
        Me.CatalogoAgrucacionBarButtonItem.Caption = "Catalogo de agrupaciones"
        Me.CatalogoAgrucacionBarButtonItem.Id = 68
        Me.CatalogoAgrucacionBarButtonItem.LargeImageIndex = 33
        Me.CatalogoAgrucacionBarButtonItem.Name = "CatalogoAgrucacionBarButtonItem"
        ToolTipTitleItem31.Text = "Catalogo de agrupaciones"
        ToolTipItem16.LeftIndent = 6
        ToolTipItem16.Text = "Mediante esta opción podrá capturar los datos necesarios para llevar el control d" & _
    "el catálogo de agrupaciones."
        ToolTipTitleItem32.LeftIndent = 6
        ToolTipTitleItem32.Text = "RalleNia"
        SuperToolTip16.Items.Add(ToolTipTitleItem31)
        SuperToolTip16.Items.Add(ToolTipItem16)
        SuperToolTip16.Items.Add(ToolTipSeparatorItem16)
        SuperToolTip16.Items.Add(ToolTipTitleItem32)
        Me.CatalogoAgrucacionBarButtonItem.SuperTip = SuperToolTip16
        '
        'BarButtonItem4
        '
        Me.BarButtonItem4.Caption = "Formatos Impresion[GAG]"
        Me.BarButtonItem4.Id = 104
        Me.BarButtonItem4.LargeImageIndex = 11
        Me.BarButtonItem4.Name = "BarButtonItem4"
        ToolTipTitleItem33.Text = "Formatos Impresión"
        ToolTipItem17.LeftIndent = 6
        ToolTipItem17.Text = "Configuración de los formatos de impresión."
        ToolTipTitleItem34.LeftIndent = 6
        ToolTipTitleItem34.Text = "RalleNia"
        SuperToolTip17.Items.Add(ToolTipTitleItem33)
        SuperToolTip17.Items.Add(ToolTipItem17)
        SuperToolTip17.Items.Add(ToolTipSeparatorItem17)
        SuperToolTip17.Items.Add(ToolTipTitleItem34)
        Me.BarButtonItem4.SuperTip = SuperToolTip17
        '
        'RibbonPageGroup4
        '
        Me.RibbonPageGroup4.ItemLinks.Add(Me.ClientesBarButtonItem)
        Me.RibbonPageGroup4.ItemLinks.Add(Me.ProductBarButtonItem)
        Me.RibbonPageGroup4.ItemLinks.Add(Me.eSupplierBarButtonItem, True)
        Me.RibbonPageGroup4.ItemLinks.Add(Me.ProductSupplierBarButtonItem)
        Me.RibbonPageGroup4.ItemLinks.Add(Me.TrabajadorBarButtonItem)
        Me.RibbonPageGroup4.ItemLinks.Add(Me.ProductosTrabajadorBarButtonItem)
        Me.RibbonPageGroup4.Name = "RibbonPageGroup4"
        Me.RibbonPageGroup4.Text = "Cuentas contables"
        '
        'ClientesBarButtonItem
        '
        Me.ClientesBarButtonItem.Caption = "Cuentas Contables Clientes"
        Me.ClientesBarButtonItem.Id = 77
        Me.ClientesBarButtonItem.LargeImageIndex = 39
        Me.ClientesBarButtonItem.Name = "ClientesBarButtonItem"
        ToolTipTitleItem35.Text = "Cuentas Contables Clientes"
        ToolTipItem18.LeftIndent = 6
        ToolTipItem18.Text = "Permite editar la cuenta contable asignada al Cliente."
        ToolTipTitleItem36.LeftIndent = 6
        ToolTipTitleItem36.Text = "RalleNia"
        SuperToolTip18.Items.Add(ToolTipTitleItem35)
        SuperToolTip18.Items.Add(ToolTipItem18)
        SuperToolTip18.Items.Add(ToolTipSeparatorItem18)
        SuperToolTip18.Items.Add(ToolTipTitleItem36)
        Me.ClientesBarButtonItem.SuperTip = SuperToolTip18
        '
        'ProductBarButtonItem
        '
        Me.ProductBarButtonItem.Caption = "Cuentas Contables Productos"
        Me.ProductBarButtonItem.Id = 79
        Me.ProductBarButtonItem.LargeImageIndex = 39
        Me.ProductBarButtonItem.Name = "ProductBarButtonItem"
        ToolTipTitleItem37.Text = "Cuentas Contables Productos"
        ToolTipItem19.LeftIndent = 6
        ToolTipItem19.Text = "Permite editar la cuenta contable asignada al Producto."
        ToolTipTitleItem38.LeftIndent = 6
        ToolTipTitleItem38.Text = "RalleNia"
        SuperToolTip19.Items.Add(ToolTipTitleItem37)
        SuperToolTip19.Items.Add(ToolTipItem19)
        SuperToolTip19.Items.Add(ToolTipSeparatorItem19)
        SuperToolTip19.Items.Add(ToolTipTitleItem38)
        Me.ProductBarButtonItem.SuperTip = SuperToolTip19
        '
        'eSupplierBarButtonItem
        '
        Me.eSupplierBarButtonItem.Caption = "Cuentas Contables Proveedores"
        Me.eSupplierBarButtonItem.Id = 78
        Me.eSupplierBarButtonItem.LargeImageIndex = 39
        Me.eSupplierBarButtonItem.Name = "eSupplierBarButtonItem"
        ToolTipTitleItem39.Text = "Cuentas Contables Proveedores"
        ToolTipItem20.LeftIndent = 6
        ToolTipItem20.Text = "Permite editar la cuenta contable asignada al Proveedor."
        ToolTipTitleItem40.LeftIndent = 6
        ToolTipTitleItem40.Text = "RalleNia"
        SuperToolTip20.Items.Add(ToolTipTitleItem39)
        SuperToolTip20.Items.Add(ToolTipItem20)
        SuperToolTip20.Items.Add(ToolTipSeparatorItem20)
        SuperToolTip20.Items.Add(ToolTipTitleItem40)
        Me.eSupplierBarButtonItem.SuperTip = SuperToolTip20
        '
        'ProductSupplierBarButtonItem
        '
        Me.ProductSupplierBarButtonItem.Caption = "Cuentas Contables Productos Proveedores"
        Me.ProductSupplierBarButtonItem.Id = 80
        Me.ProductSupplierBarButtonItem.LargeImageIndex = 39
        Me.ProductSupplierBarButtonItem.Name = "ProductSupplierBarButtonItem"
        ToolTipTitleItem41.Text = "Cuentas Contables Productos-Proveedores"
        ToolTipItem21.LeftIndent = 6
        ToolTipItem21.Text = "Permite editar el registro de Productos-Proveedor"
        ToolTipTitleItem42.LeftIndent = 6
        ToolTipTitleItem42.Text = "RalleNia"
        SuperToolTip21.Items.Add(ToolTipTitleItem41)
        SuperToolTip21.Items.Add(ToolTipItem21)
        SuperToolTip21.Items.Add(ToolTipSeparatorItem21)
        SuperToolTip21.Items.Add(ToolTipTitleItem42)
        Me.ProductSupplierBarButtonItem.SuperTip = SuperToolTip21
        '
        'TrabajadorBarButtonItem
        '
        Me.TrabajadorBarButtonItem.Caption = "Cuentas Contables Trabajador"
        Me.TrabajadorBarButtonItem.Id = 81
        Me.TrabajadorBarButtonItem.LargeImageIndex = 39
        Me.TrabajadorBarButtonItem.Name = "TrabajadorBarButtonItem"
        ToolTipTitleItem43.Text = "Cuentas Contables Trabajador"
        ToolTipItem22.LeftIndent = 6
        ToolTipItem22.Text = "Permite editar la cuenta contable asignada al Trabajador."
        ToolTipTitleItem44.LeftIndent = 6
        ToolTipTitleItem44.Text = "RalleNia"
        SuperToolTip22.Items.Add(ToolTipTitleItem43)
        SuperToolTip22.Items.Add(ToolTipItem22)
        SuperToolTip22.Items.Add(ToolTipSeparatorItem22)
        SuperToolTip22.Items.Add(ToolTipTitleItem44)
        Me.TrabajadorBarButtonItem.SuperTip = SuperToolTip22
        '
        'ProductosTrabajadorBarButtonItem
        '
        Me.ProductosTrabajadorBarButtonItem.Caption = "Cuentas Contables Productos trabajador"
        Me.ProductosTrabajadorBarButtonItem.Id = 82
        Me.ProductosTrabajadorBarButtonItem.LargeImageIndex = 39
        Me.ProductosTrabajadorBarButtonItem.Name = "ProductosTrabajadorBarButtonItem"
        ToolTipTitleItem45.Text = "Cuentas Contables Productos-Trabajador"
        ToolTipItem23.LeftIndent = 6
        ToolTipItem23.Text = "Permite editar los registros de Percepciones y Deducciones."
        ToolTipTitleItem46.LeftIndent = 6
        ToolTipTitleItem46.Text = "RalleNia"
        SuperToolTip23.Items.Add(ToolTipTitleItem45)
        SuperToolTip23.Items.Add(ToolTipItem23)
        SuperToolTip23.Items.Add(ToolTipSeparatorItem23)
        SuperToolTip23.Items.Add(ToolTipTitleItem46)
        Me.ProductosTrabajadorBarButtonItem.SuperTip = SuperToolTip23
        '
        'RestriccionesRibbonPageGroup
        '
        Me.RestriccionesRibbonPageGroup.ItemLinks.Add(Me.RestriccionesBarButtonItem)
        Me.RestriccionesRibbonPageGroup.Name = "RestriccionesRibbonPageGroup"
        Me.RestriccionesRibbonPageGroup.Text = "Restricciones"
        '
        'RestriccionesBarButtonItem
        '
        Me.RestriccionesBarButtonItem.Caption = "Restricciones"
        Me.RestriccionesBarButtonItem.Id = 88
        Me.RestriccionesBarButtonItem.LargeImageIndex = 16
        Me.RestriccionesBarButtonItem.Name = "RestriccionesBarButtonItem"
        ToolTipTitleItem47.Text = "Restricciones"
        ToolTipItem24.LeftIndent = 6
        ToolTipItem24.Text = "Configuración de usuarios con series y sucursales permitidas."
        ToolTipTitleItem48.LeftIndent = 6
        ToolTipTitleItem48.Text = "RalleNia"
        SuperToolTip24.Items.Add(ToolTipTitleItem47)
        SuperToolTip24.Items.Add(ToolTipItem24)
        SuperToolTip24.Items.Add(ToolTipSeparatorItem24)
        SuperToolTip24.Items.Add(ToolTipTitleItem48)
        Me.RestriccionesBarButtonItem.SuperTip = SuperToolTip24
        '
        'FillBooksBarButtonItem
        '
        Me.FillBooksBarButtonItem.Caption = "ldfd"
        Me.FillBooksBarButtonItem.Id = 83
        Me.FillBooksBarButtonItem.Name = "FillBooksBarButtonItem"
        '
        'PopupMenu1
        '
        Me.PopupMenu1.ItemLinks.Add(Me.BarSubItem1)
        Me.PopupMenu1.ItemLinks.Add(Me.BarSubItem2)
        Me.PopupMenu1.ItemLinks.Add(Me.BarSubItem3)
        Me.PopupMenu1.ItemLinks.Add(Me.BarSubItem4)
        Me.PopupMenu1.Name = "PopupMenu1"
        Me.PopupMenu1.Ribbon = Me.RibbonControl
        '
        'BarSubItem1
        '
        Me.BarSubItem1.Caption = "Cofiguracion"
        Me.BarSubItem1.Id = 95
        Me.BarSubItem1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem8), New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem6), New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem7)})
        Me.BarSubItem1.Name = "BarSubItem1"
        '
        'BarSubItem8
        '
        Me.BarSubItem8.Caption = "Inicializa Sistema"
        Me.BarSubItem8.Id = 103
        Me.BarSubItem8.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.GeneralConfigBarButtonItem, "Configuracion General[GAI]"), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem1, "Empresas[GAC]"), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.CatalogoAgrucacionBarButtonItem, "Catalogo de agrupaciones[GAE]")})
        Me.BarSubItem8.Name = "BarSubItem8"
        '
        'BarSubItem6
        '
        Me.BarSubItem6.Caption = "Configuracion Basica"
        Me.BarSubItem6.Id = 101
        Me.BarSubItem6.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.GeneralConfigBarButtonItem, "Configuracion General[GAI]"), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem1, "Empresas[GAC]"), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.eSupplierBarButtonItem, "Cuentas Contables Proveedores[GAM]"), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ClientesBarButtonItem, "Cuentas Contables Clientes[GAL]"), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ProductBarButtonItem, "Cuentas Contables Productos[GAN]"), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ProductSupplierBarButtonItem, "Cuentas Contables Productos Proveedores[GAO]"), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.TrabajadorBarButtonItem, "Cuentas Contables Trabajador[GAP]"), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ProductosTrabajadorBarButtonItem, "Cuentas Contables Producotos trabajador[GAQ]")})
        Me.BarSubItem6.Name = "BarSubItem6"
        '
        'BarSubItem7
        '
        Me.BarSubItem7.Caption = "Configuracion Avanzada"
        Me.BarSubItem7.Id = 102
        Me.BarSubItem7.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem4), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.RestriccionesBarButtonItem, "Restricciones[XANC220010]")})
        Me.BarSubItem7.Name = "BarSubItem7"
        '
        'BarSubItem2
        '
        Me.BarSubItem2.Caption = "Operacion"
        Me.BarSubItem2.Id = 97
        Me.BarSubItem2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem9)})
        Me.BarSubItem2.Name = "BarSubItem2"
        '
        'BarSubItem9
        '
        Me.BarSubItem9.Caption = "Diaria"
        Me.BarSubItem9.Id = 123
        Me.BarSubItem9.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ImportacionRecibosBarButtonItem, "Importacion de XML[GAB]"), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ImpoertTXTBarButtonItem, "Importar txt[GAV]"), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.nComprobantesBarButtonItem, "Comprobantes importados[GAD]"), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BitacoraBarButtonItem, "Bitacora[CAJ]"), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.GroupComprobantesBarButtonItem, "Grupos Comprobantes[GAT]"), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.NoAccountingBarButtonItem, "No contabilizadas[GAU]")})
        Me.BarSubItem9.Name = "BarSubItem9"
        '
        'BarSubItem3
        '
        Me.BarSubItem3.Caption = "Reportes"
        Me.BarSubItem3.Id = 98
        Me.BarSubItem3.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.ResumenBarButtonItem, "Resumen anual[GAK]")})
        Me.BarSubItem3.Name = "BarSubItem3"
        '
        'BarSubItem4
        '
        Me.BarSubItem4.Caption = "Procesos"
        Me.BarSubItem4.Id = 99
        Me.BarSubItem4.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.CHKBarButtonItem, "Verificacion de Tablas[GAA]"), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.gMaestraBarButtonItem, "Verificar gMaestra_ReciboNet[GAS]"), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.FillBarButtonItem, "Llenar books adicionales[GAR]"), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem11, "Ayuda de Procesos[HELP]"), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.BarButtonItem2, "Parámetros en uso [GAZ]")})
        Me.BarSubItem4.Name = "BarSubItem4"
        '
        'BarButtonItem3
        '
        Me.BarButtonItem3.Caption = "Cofiguracion "
        Me.BarButtonItem3.Id = 91
        Me.BarButtonItem3.Name = "BarButtonItem3"
        '
        'BarButtonItem5
        '
        Me.BarButtonItem5.Id = 96
        Me.BarButtonItem5.Name = "BarButtonItem5"
        '
        'BarSubItem5
        '
        Me.BarSubItem5.Caption = "Inicializa el sistema"
        Me.BarSubItem5.Id = 100
        Me.BarSubItem5.Name = "BarSubItem5"
        '
        'RibbonMainForm
        '
        Me.Appearance.Image = CType(resources.GetObject("xGDM100010.Appearance.Image"), System.Drawing.Image)
        Me.Appearance.Options.UseImage = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(1076, 524)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "RibbonMainForm"
        Me.Text = "Minetra"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainApplicationMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CHKBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage2 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ImportExcelBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents GeneralConfigBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RecibosGeneradosBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PendienteEnvioBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents CanceladosBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents GeneradosBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ImportacionRecibosBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RecibosFaltantesBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem As DevExpress.XtraBars.BarButtonItem
    Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents GeneralImportBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage3 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup3 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DownloadCFDIBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents CatalogoAgrucacionBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents AdjunrarRPTBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ConfiguracionGeneralBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BitacoraBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents nComprobantesBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ResumenBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ClientesBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup4 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents eSupplierBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ProductBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ProductSupplierBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents TrabajadorBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ProductosTrabajadorBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents FillBooksBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents FillBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents gMaestraBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents GroupComprobantesBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents NoAccountingBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RestriccionesBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RestriccionesRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ImpoertTXTBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem2 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PopupMenu1 As DevExpress.XtraBars.PopupMenu
    Friend WithEvents BarButtonItem3 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubItem1 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem8 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem6 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem7 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem2 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem3 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarSubItem4 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarButtonItem5 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubItem5 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarButtonItem4 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubItem9 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents BarButtonItem11 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup5 As DevExpress.XtraBars.Ribbon.RibbonPageGroup

End Class
