Partial Public NotInheritable Class BookExportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me._components = New System.ComponentModel.Container()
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BookExportForm))
		Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
		Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
		Me.btnActualizarDatos = New DevExpress.XtraBars.BarButtonItem()
		Me.btnImportar = New DevExpress.XtraBars.BarButtonItem()
		Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
		Me.BarButtonItem11 = New DevExpress.XtraBars.BarButtonItem()
		Me.BarButtonItem12 = New DevExpress.XtraBars.BarButtonItem()
		Me.BarButtonItem13 = New DevExpress.XtraBars.BarButtonItem()
		Me.SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(SplashForm), True, True)
		Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me._components)
		Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
		Me.chkHasta = New DevExpress.XtraEditors.CheckEdit()
		Me.ViewGroupControl1 = New DevExpress.XtraEditors.GroupControl()
		Me.chkSegundos = New DevExpress.XtraEditors.CheckEdit()
		Me.chkJue = New DevExpress.XtraEditors.CheckEdit()
		Me.chkSup = New DevExpress.XtraEditors.CheckEdit()
		Me.chkLun = New DevExpress.XtraEditors.CheckEdit()
		Me.chkMar = New DevExpress.XtraEditors.CheckEdit()
		Me.chkMie = New DevExpress.XtraEditors.CheckEdit()
		Me.riSupply = New DevExpress.XtraEditors.LookUpEdit()
		Me.FileName = New DevExpress.XtraEditors.ButtonEdit()
		Me.Path = New DevExpress.XtraEditors.ButtonEdit()
		Me.GridControl2 = New DevExpress.XtraGrid.GridControl()
		Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
		Me.GridViewColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.GridViewColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.RepositoryItemCheckEdit7 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
		Me.GridViewColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.RepositoryItemMemoEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
		Me.GridViewColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.GridViewColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.GridViewColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.GridViewColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.GridViewColumn8 = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.GridViewColumn9 = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.GridViewColumn10 = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.GridViewColumn11 = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.GridViewColumn12 = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.GridViewColumn13 = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.GridViewColumn14 = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.RepositoryItemHyperLinkEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
		Me.RepositoryItemCheckEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
		Me.RepositoryItemCheckEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
		Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
		Me.RepositoryItemCheckEdit4 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
		Me.RepositoryItemCheckEdit5 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
		Me.RepositoryItemCheckEdit6 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
		Me.RepositoryItemCheckEdit8 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
		Me.RepositoryItemTextEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
		Me.btnVerHA = New DevExpress.XtraEditors.ButtonEdit()
		Me.btnExportar = New DevExpress.XtraEditors.ButtonEdit()
		Me.btnExportrarVersion1 = New DevExpress.XtraEditors.ButtonEdit()
		Me.riDateEdit = New DevExpress.XtraEditors.DateEdit()
		Me.rtDateEdit = New DevExpress.XtraEditors.DateEdit()
		Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
		Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
		Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
		Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
		Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
		Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
		Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
		Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
		Me.LayoutControlItem8 = New DevExpress.XtraLayout.LayoutControlItem()
		Me.LayoutControlItem9 = New DevExpress.XtraLayout.LayoutControlItem()
		Me.LayoutControlItem10 = New DevExpress.XtraLayout.LayoutControlItem()
		Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
		Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
		Me.LayoutControlItem11 = New DevExpress.XtraLayout.LayoutControlItem()
		Me.EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
		Me.fbd = New System.Windows.Forms.FolderBrowserDialog()
		CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.ClientPanel.SuspendLayout()
		CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.LayoutControl1.SuspendLayout()
		CType(Me.chkHasta.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ViewGroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.ViewGroupControl1.SuspendLayout()
		CType(Me.chkSegundos.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.chkJue.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.chkSup.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.chkLun.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.chkMar.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.chkMie.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.riSupply.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.FileName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Path.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GridControl2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.RepositoryItemCheckEdit7, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.RepositoryItemMemoEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.RepositoryItemHyperLinkEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.RepositoryItemCheckEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.RepositoryItemCheckEdit5, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.RepositoryItemCheckEdit6, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.RepositoryItemCheckEdit8, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.btnVerHA.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.btnExportar.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.btnExportrarVersion1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.riDateEdit.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.riDateEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.rtDateEdit.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.rtDateEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'RibbonControl
		'
		Me.RibbonControl.ExpandCollapseItem.Id = 0
		Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.btnActualizarDatos, Me.BarButtonItem11, Me.BarButtonItem12, Me.BarButtonItem13, Me.btnImportar})
		Me.RibbonControl.LargeImages = Me.ImageCollection1
		Me.RibbonControl.MaxItemId = 14
		Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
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
		Me.GeneralSmallImageCollection.Images.SetKeyName(0, "Stop_16.gif")
		Me.GeneralSmallImageCollection.Images.SetKeyName(1, "No_16.gif")
		Me.GeneralSmallImageCollection.Images.SetKeyName(2, "Ok_16.gif")
		Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Filter_16.gif")
		'
		'RibbonPage1
		'
		Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1, Me.RibbonPageGroup2})
		Me.RibbonPage1.Name = "RibbonPage1"
		Me.RibbonPage1.Text = "Generales"
		'
		'RibbonPageGroup1
		'
		Me.RibbonPageGroup1.ItemLinks.Add(Me.btnActualizarDatos)
		Me.RibbonPageGroup1.ItemLinks.Add(Me.btnImportar)
		Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
		Me.RibbonPageGroup1.Text = "Balance General"
		'
		'btnActualizarDatos
		'
		Me.btnActualizarDatos.Caption = "Mostrar saldos"
		Me.btnActualizarDatos.Id = 8
		Me.btnActualizarDatos.ImageOptions.LargeImageIndex = 3
		Me.btnActualizarDatos.Name = "btnActualizarDatos"
		'
		'btnImportar
		'
		Me.btnImportar.Caption = "Importar"
		Me.btnImportar.Id = 13
		Me.btnImportar.ImageOptions.LargeImageIndex = 6
		Me.btnImportar.Name = "btnImportar"
		'
		'RibbonPageGroup2
		'
		Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonItem11)
		Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonItem12)
		Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonItem13)
		Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
		Me.RibbonPageGroup2.Text = "Balance General"
		'
		'BarButtonItem11
		'
		Me.BarButtonItem11.Caption = "Exportar"
		Me.BarButtonItem11.Id = 10
		Me.BarButtonItem11.ImageOptions.LargeImageIndex = 2
		Me.BarButtonItem11.Name = "BarButtonItem11"
		'
		'BarButtonItem12
		'
		Me.BarButtonItem12.Caption = "Exportar a HA"
		Me.BarButtonItem12.Id = 11
		Me.BarButtonItem12.ImageOptions.LargeImageIndex = 1
		Me.BarButtonItem12.Name = "BarButtonItem12"
		'
		'BarButtonItem13
		'
		Me.BarButtonItem13.Caption = "Exportar a HA"
		Me.BarButtonItem13.Id = 12
		Me.BarButtonItem13.ImageOptions.LargeImageIndex = 0
		Me.BarButtonItem13.Name = "BarButtonItem13"
		'
		'ImageCollection1
		'
		Me.ImageCollection1.ImageSize = New System.Drawing.Size(32, 32)
		Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
		Me.ImageCollection1.Images.SetKeyName(0, "ExportToXLSX_32x32.png")
		Me.ImageCollection1.Images.SetKeyName(1, "ExportToXLS_32x32.png")
		Me.ImageCollection1.Images.SetKeyName(2, "ExportToText_32x32.png")
		Me.ImageCollection1.Images.SetKeyName(3, "XRTAFieldQuery_32x32.png")
		Me.ImageCollection1.Images.SetKeyName(4, "Export_32x32.png")
		Me.ImageCollection1.Images.SetKeyName(5, "Export2_32x32.png")
		'
		'LayoutControl1
		'
		Me.LayoutControl1.Controls.Add(Me.chkHasta)
		Me.LayoutControl1.Controls.Add(Me.ViewGroupControl1)
		Me.LayoutControl1.Controls.Add(Me.riSupply)
		Me.LayoutControl1.Controls.Add(Me.FileName)
		Me.LayoutControl1.Controls.Add(Me.Path)
		Me.LayoutControl1.Controls.Add(Me.GridControl2)
		Me.LayoutControl1.Controls.Add(Me.btnVerHA)
		Me.LayoutControl1.Controls.Add(Me.btnExportar)
		Me.LayoutControl1.Controls.Add(Me.btnExportrarVersion1)
		Me.LayoutControl1.Controls.Add(Me.riDateEdit)
		Me.LayoutControl1.Controls.Add(Me.rtDateEdit)
		Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
		Me.LayoutControl1.Name = "LayoutControl1"
		Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(846, 290, 250, 350)
		Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
		Me.LayoutControl1.Root = Me.LayoutControlGroup1
		Me.LayoutControl1.Size = New System.Drawing.Size(780, 557)
		Me.LayoutControl1.TabIndex = 0
		Me.LayoutControl1.Text = "LayoutControl1"
		'
		'chkHasta
		'
		Me.chkHasta.Location = New System.Drawing.Point(12, 156)
		Me.chkHasta.MenuManager = Me.RibbonControl
		Me.chkHasta.Name = "chkHasta"
		Me.chkHasta.Properties.Caption = "Hasta"
		Me.chkHasta.Size = New System.Drawing.Size(186, 19)
		Me.chkHasta.StyleController = Me.LayoutControl1
		ToolTipTitleItem1.Text = "Fecha final"
		ToolTipItem1.LeftIndent = 6
		ToolTipItem1.Text = "Introduzca la fecha de inicio del período en que se vendieron los artículos"
		ToolTipTitleItem2.LeftIndent = 6
		ToolTipTitleItem2.Text = "Ctrl+F1 para más ayuda"
		SuperToolTip1.Items.Add(ToolTipTitleItem1)
		SuperToolTip1.Items.Add(ToolTipItem1)
		SuperToolTip1.Items.Add(ToolTipTitleItem2)
		Me.chkHasta.SuperTip = SuperToolTip1
		Me.chkHasta.TabIndex = 23
		'
		'ViewGroupControl1
		'
		Me.ViewGroupControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ViewGroupControl1.Controls.Add(Me.chkSegundos)
		Me.ViewGroupControl1.Controls.Add(Me.chkJue)
		Me.ViewGroupControl1.Controls.Add(Me.chkSup)
		Me.ViewGroupControl1.Controls.Add(Me.chkLun)
		Me.ViewGroupControl1.Controls.Add(Me.chkMar)
		Me.ViewGroupControl1.Controls.Add(Me.chkMie)
		Me.ViewGroupControl1.Location = New System.Drawing.Point(12, 179)
		Me.ViewGroupControl1.Name = "ViewGroupControl1"
		Me.ViewGroupControl1.Size = New System.Drawing.Size(756, 22)
		Me.ViewGroupControl1.TabIndex = 21
		Me.ViewGroupControl1.Text = "11/05/2010"
		'
		'chkSegundos
		'
		Me.chkSegundos.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.chkSegundos.Location = New System.Drawing.Point(608, 22)
		Me.chkSegundos.MenuManager = Me.RibbonControl
		Me.chkSegundos.Name = "chkSegundos"
		Me.chkSegundos.Properties.Caption = "Incluir segundos"
		Me.chkSegundos.Size = New System.Drawing.Size(131, 19)
		Me.chkSegundos.TabIndex = 17
		'
		'chkJue
		'
		Me.chkJue.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.chkJue.Location = New System.Drawing.Point(456, 22)
		Me.chkJue.MenuManager = Me.RibbonControl
		Me.chkJue.Name = "chkJue"
		Me.chkJue.Properties.Caption = "chkJue"
		Me.chkJue.Size = New System.Drawing.Size(129, 19)
		Me.chkJue.TabIndex = 16
		'
		'chkSup
		'
		Me.chkSup.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.chkSup.Location = New System.Drawing.Point(349, 22)
		Me.chkSup.MenuManager = Me.RibbonControl
		Me.chkSup.Name = "chkSup"
		Me.chkSup.Properties.Caption = "Sábado"
		Me.chkSup.Size = New System.Drawing.Size(75, 19)
		Me.chkSup.TabIndex = 15
		'
		'chkLun
		'
		Me.chkLun.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.chkLun.Location = New System.Drawing.Point(238, 22)
		Me.chkLun.MenuManager = Me.RibbonControl
		Me.chkLun.Name = "chkLun"
		Me.chkLun.Properties.Caption = "Miércoles"
		Me.chkLun.Size = New System.Drawing.Size(75, 19)
		Me.chkLun.TabIndex = 14
		'
		'chkMar
		'
		Me.chkMar.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.chkMar.Location = New System.Drawing.Point(117, 22)
		Me.chkMar.MenuManager = Me.RibbonControl
		Me.chkMar.Name = "chkMar"
		Me.chkMar.Properties.Caption = "Miércoles"
		Me.chkMar.Size = New System.Drawing.Size(89, 19)
		Me.chkMar.TabIndex = 13
		'
		'chkMie
		'
		Me.chkMie.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.chkMie.Location = New System.Drawing.Point(17, 22)
		Me.chkMie.MenuManager = Me.RibbonControl
		Me.chkMie.Name = "chkMie"
		Me.chkMie.Properties.Caption = "Miércoles"
		Me.chkMie.Size = New System.Drawing.Size(75, 19)
		Me.chkMie.TabIndex = 12
		'
		'riSupply
		'
		Me.riSupply.Location = New System.Drawing.Point(194, 36)
		Me.riSupply.MenuManager = Me.RibbonControl
		Me.riSupply.Name = "riSupply"
		Me.riSupply.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
		Me.riSupply.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("Name1", "Name1")})
		Me.riSupply.Properties.NullText = "Todos"
		Me.riSupply.Size = New System.Drawing.Size(574, 20)
		Me.riSupply.StyleController = Me.LayoutControl1
		Me.riSupply.TabIndex = 6
		'
		'FileName
		'
		Me.FileName.Location = New System.Drawing.Point(194, 132)
		Me.FileName.MenuManager = Me.RibbonControl
		Me.FileName.Name = "FileName"
		Me.FileName.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
		Me.FileName.Size = New System.Drawing.Size(194, 20)
		Me.FileName.StyleController = Me.LayoutControl1
		ToolTipTitleItem3.Text = ""
		ToolTipItem2.LeftIndent = 6
		ToolTipItem2.Text = "Descripción"
		ToolTipTitleItem4.LeftIndent = 6
		ToolTipTitleItem4.Text = ""
		SuperToolTip2.Items.Add(ToolTipTitleItem3)
		SuperToolTip2.Items.Add(ToolTipItem2)
		SuperToolTip2.Items.Add(ToolTipSeparatorItem1)
		SuperToolTip2.Items.Add(ToolTipTitleItem4)
		Me.FileName.SuperTip = SuperToolTip2
		Me.FileName.TabIndex = 15
		'
		'Path
		'
		Me.Path.Location = New System.Drawing.Point(194, 60)
		Me.Path.MenuManager = Me.RibbonControl
		Me.Path.Name = "Path"
		Me.Path.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
		Me.Path.Size = New System.Drawing.Size(574, 20)
		Me.Path.StyleController = Me.LayoutControl1
		ToolTipTitleItem5.Text = "Directorio destino"
		ToolTipItem3.LeftIndent = 6
		ToolTipItem3.Text = "Seleccione el directorio destino"
		ToolTipTitleItem6.LeftIndent = 6
		ToolTipTitleItem6.Text = ""
		SuperToolTip3.Items.Add(ToolTipTitleItem5)
		SuperToolTip3.Items.Add(ToolTipItem3)
		SuperToolTip3.Items.Add(ToolTipSeparatorItem2)
		SuperToolTip3.Items.Add(ToolTipTitleItem6)
		Me.Path.SuperTip = SuperToolTip3
		Me.Path.TabIndex = 14
		'
		'GridControl2
		'
		Me.GridControl2.AllowDrop = True
		Me.GridControl2.Location = New System.Drawing.Point(12, 215)
		Me.GridControl2.MainView = Me.GridView2
		Me.GridControl2.Name = "GridControl2"
		Me.GridControl2.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemHyperLinkEdit1, Me.RepositoryItemCheckEdit3, Me.RepositoryItemCheckEdit2, Me.RepositoryItemCheckEdit1, Me.RepositoryItemCheckEdit4, Me.RepositoryItemCheckEdit5, Me.RepositoryItemCheckEdit6, Me.RepositoryItemTextEdit2, Me.RepositoryItemCheckEdit8, Me.RepositoryItemCheckEdit7, Me.RepositoryItemMemoEdit1})
		Me.GridControl2.Size = New System.Drawing.Size(756, 330)
		Me.GridControl2.TabIndex = 13
		Me.GridControl2.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView2})
		'
		'GridView2
		'
		Me.GridView2.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridViewColumn1, Me.GridViewColumn2, Me.GridViewColumn3, Me.GridViewColumn4, Me.GridViewColumn5, Me.GridViewColumn6, Me.GridViewColumn7, Me.GridViewColumn8, Me.GridViewColumn9, Me.GridViewColumn10, Me.GridViewColumn11, Me.GridViewColumn12, Me.GridViewColumn13, Me.GridViewColumn14})
		Me.GridView2.GridControl = Me.GridControl2
		Me.GridView2.Name = "GridView2"
		Me.GridView2.OptionsBehavior.Editable = False
		Me.GridView2.OptionsBehavior.ReadOnly = True
		Me.GridView2.OptionsView.ShowFooter = True
		Me.GridView2.OptionsView.ShowPreview = True
		Me.GridView2.PreviewFieldName = "SupplyCenterName"
		'
		'GridViewColumn1
		'
		Me.GridViewColumn1.Caption = "ID"
		Me.GridViewColumn1.FieldName = "SupplyCenterID"
		Me.GridViewColumn1.Name = "GridViewColumn1"
		Me.GridViewColumn1.OptionsColumn.ReadOnly = True
		Me.GridViewColumn1.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "SupplyCenterID", "{0:###,###,###}")})
		Me.GridViewColumn1.Visible = True
		Me.GridViewColumn1.VisibleIndex = 0
		Me.GridViewColumn1.Width = 90
		'
		'GridViewColumn2
		'
		Me.GridViewColumn2.Caption = "Nombre de centros"
		Me.GridViewColumn2.ColumnEdit = Me.RepositoryItemCheckEdit7
		Me.GridViewColumn2.FieldName = "FileName"
		Me.GridViewColumn2.MaxWidth = 60
		Me.GridViewColumn2.MinWidth = 60
		Me.GridViewColumn2.Name = "GridViewColumn2"
		Me.GridViewColumn2.OptionsColumn.ReadOnly = True
		Me.GridViewColumn2.UnboundType = DevExpress.Data.UnboundColumnType.[Boolean]
		Me.GridViewColumn2.Width = 60
		'
		'RepositoryItemCheckEdit7
		'
		Me.RepositoryItemCheckEdit7.AutoHeight = False
		Me.RepositoryItemCheckEdit7.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Standard
		Me.RepositoryItemCheckEdit7.DisplayValueChecked = "Sí"
		Me.RepositoryItemCheckEdit7.DisplayValueUnchecked = "No"
		Me.RepositoryItemCheckEdit7.Name = "RepositoryItemCheckEdit7"
		'
		'GridViewColumn3
		'
		Me.GridViewColumn3.Caption = "Centro"
		Me.GridViewColumn3.ColumnEdit = Me.RepositoryItemMemoEdit1
		Me.GridViewColumn3.FieldName = "SupplyCenterName"
		Me.GridViewColumn3.Name = "GridViewColumn3"
		Me.GridViewColumn3.OptionsColumn.ReadOnly = True
		Me.GridViewColumn3.Visible = True
		Me.GridViewColumn3.VisibleIndex = 11
		Me.GridViewColumn3.Width = 110
		'
		'RepositoryItemMemoEdit1
		'
		Me.RepositoryItemMemoEdit1.Name = "RepositoryItemMemoEdit1"
		'
		'GridViewColumn4
		'
		Me.GridViewColumn4.Caption = "No. Proveedor"
		Me.GridViewColumn4.FieldName = "SupplierNumber"
		Me.GridViewColumn4.Name = "GridViewColumn4"
		Me.GridViewColumn4.OptionsColumn.ReadOnly = True
		Me.GridViewColumn4.Visible = True
		Me.GridViewColumn4.VisibleIndex = 2
		Me.GridViewColumn4.Width = 68
		'
		'GridViewColumn5
		'
		Me.GridViewColumn5.Caption = "Nombre de Proveedor"
		Me.GridViewColumn5.FieldName = "SupplierName"
		Me.GridViewColumn5.Name = "GridViewColumn5"
		Me.GridViewColumn5.OptionsColumn.ReadOnly = True
		Me.GridViewColumn5.Visible = True
		Me.GridViewColumn5.VisibleIndex = 3
		Me.GridViewColumn5.Width = 68
		'
		'GridViewColumn6
		'
		Me.GridViewColumn6.Caption = "Serie"
		Me.GridViewColumn6.FieldName = "Serie"
		Me.GridViewColumn6.Name = "GridViewColumn6"
		Me.GridViewColumn6.OptionsColumn.ReadOnly = True
		Me.GridViewColumn6.Visible = True
		Me.GridViewColumn6.VisibleIndex = 4
		Me.GridViewColumn6.Width = 94
		'
		'GridViewColumn7
		'
		Me.GridViewColumn7.Caption = "Folio"
		Me.GridViewColumn7.FieldName = "Folio"
		Me.GridViewColumn7.Name = "GridViewColumn7"
		Me.GridViewColumn7.OptionsColumn.ReadOnly = True
		Me.GridViewColumn7.Visible = True
		Me.GridViewColumn7.VisibleIndex = 5
		Me.GridViewColumn7.Width = 63
		'
		'GridViewColumn8
		'
		Me.GridViewColumn8.Caption = "UUID"
		Me.GridViewColumn8.FieldName = "UUID"
		Me.GridViewColumn8.Name = "GridViewColumn8"
		Me.GridViewColumn8.OptionsColumn.ReadOnly = True
		Me.GridViewColumn8.Visible = True
		Me.GridViewColumn8.VisibleIndex = 6
		Me.GridViewColumn8.Width = 63
		'
		'GridViewColumn9
		'
		Me.GridViewColumn9.Caption = "Valor"
		Me.GridViewColumn9.DisplayFormat.FormatString = "{0:\#\,\#\#0\.00}"
		Me.GridViewColumn9.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
		Me.GridViewColumn9.FieldName = "Valor"
		Me.GridViewColumn9.Name = "GridViewColumn9"
		Me.GridViewColumn9.OptionsColumn.ReadOnly = True
		Me.GridViewColumn9.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Valor", "{0:\#\,\#\#0\.00}")})
		Me.GridViewColumn9.UnboundType = DevExpress.Data.UnboundColumnType.[Decimal]
		Me.GridViewColumn9.Visible = True
		Me.GridViewColumn9.VisibleIndex = 10
		Me.GridViewColumn9.Width = 63
		'
		'GridViewColumn10
		'
		Me.GridViewColumn10.Caption = "Impuesto"
		Me.GridViewColumn10.DisplayFormat.FormatString = "{0:\#\,\#\#0\.00}"
		Me.GridViewColumn10.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
		Me.GridViewColumn10.FieldName = "Impuesto"
		Me.GridViewColumn10.Name = "GridViewColumn10"
		Me.GridViewColumn10.OptionsColumn.ReadOnly = True
		Me.GridViewColumn10.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Impuesto", "{0:\#\,\#\#0\.00}")})
		Me.GridViewColumn10.Visible = True
		Me.GridViewColumn10.VisibleIndex = 9
		Me.GridViewColumn10.Width = 63
		'
		'GridViewColumn11
		'
		Me.GridViewColumn11.Caption = "Status"
		Me.GridViewColumn11.FieldName = "Status"
		Me.GridViewColumn11.Name = "GridViewColumn11"
		Me.GridViewColumn11.OptionsColumn.ReadOnly = True
		Me.GridViewColumn11.Visible = True
		Me.GridViewColumn11.VisibleIndex = 1
		Me.GridViewColumn11.Width = 68
		'
		'GridViewColumn12
		'
		Me.GridViewColumn12.Caption = "Tipo"
		Me.GridViewColumn12.FieldName = "Tipo"
		Me.GridViewColumn12.Name = "GridViewColumn12"
		'
		'GridViewColumn13
		'
		Me.GridViewColumn13.Caption = "Balance"
		Me.GridViewColumn13.DisplayFormat.FormatString = "{0:\#\,\#\#0\.00}"
		Me.GridViewColumn13.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
		Me.GridViewColumn13.FieldName = "Balance"
		Me.GridViewColumn13.Name = "GridViewColumn13"
		Me.GridViewColumn13.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Balance", "{0:\#\,\#\#0\.00}")})
		Me.GridViewColumn13.Visible = True
		Me.GridViewColumn13.VisibleIndex = 7
		'
		'GridViewColumn14
		'
		Me.GridViewColumn14.Caption = "Balance Ajustado"
		Me.GridViewColumn14.FieldName = "Balance Ajustado"
		Me.GridViewColumn14.Name = "GridViewColumn14"
		Me.GridViewColumn14.Visible = True
		Me.GridViewColumn14.VisibleIndex = 8
		'
		'RepositoryItemHyperLinkEdit1
		'
		Me.RepositoryItemHyperLinkEdit1.AutoHeight = False
		Me.RepositoryItemHyperLinkEdit1.Name = "RepositoryItemHyperLinkEdit1"
		Me.RepositoryItemHyperLinkEdit1.SingleClick = True
		'
		'RepositoryItemCheckEdit3
		'
		Me.RepositoryItemCheckEdit3.AutoHeight = False
		Me.RepositoryItemCheckEdit3.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
		Me.RepositoryItemCheckEdit3.Name = "RepositoryItemCheckEdit3"
		'
		'RepositoryItemCheckEdit2
		'
		Me.RepositoryItemCheckEdit2.AutoHeight = False
		Me.RepositoryItemCheckEdit2.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
		Me.RepositoryItemCheckEdit2.Name = "RepositoryItemCheckEdit2"
		'
		'RepositoryItemCheckEdit1
		'
		Me.RepositoryItemCheckEdit1.AutoHeight = False
		Me.RepositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
		Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
		'
		'RepositoryItemCheckEdit4
		'
		Me.RepositoryItemCheckEdit4.AutoHeight = False
		Me.RepositoryItemCheckEdit4.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
		Me.RepositoryItemCheckEdit4.Name = "RepositoryItemCheckEdit4"
		'
		'RepositoryItemCheckEdit5
		'
		Me.RepositoryItemCheckEdit5.AutoHeight = False
		Me.RepositoryItemCheckEdit5.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
		Me.RepositoryItemCheckEdit5.Name = "RepositoryItemCheckEdit5"
		'
		'RepositoryItemCheckEdit6
		'
		Me.RepositoryItemCheckEdit6.AutoHeight = False
		Me.RepositoryItemCheckEdit6.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
		Me.RepositoryItemCheckEdit6.Name = "RepositoryItemCheckEdit6"
		'
		'RepositoryItemCheckEdit8
		'
		Me.RepositoryItemCheckEdit8.AutoHeight = False
		Me.RepositoryItemCheckEdit8.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
		Me.RepositoryItemCheckEdit8.Name = "RepositoryItemCheckEdit8"
		'
		'RepositoryItemTextEdit2
		'
		Me.RepositoryItemTextEdit2.AutoHeight = False
		Me.RepositoryItemTextEdit2.DisplayFormat.FormatString = "{0:\#\,\#\#0\.00}"
		Me.RepositoryItemTextEdit2.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
		Me.RepositoryItemTextEdit2.Name = "RepositoryItemTextEdit2"
		'
		'btnVerHA
		'
		Me.btnVerHA.Location = New System.Drawing.Point(574, 132)
		Me.btnVerHA.MenuManager = Me.RibbonControl
		Me.btnVerHA.Name = "btnVerHA"
		Me.btnVerHA.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
		Me.btnVerHA.Size = New System.Drawing.Size(194, 20)
		Me.btnVerHA.StyleController = Me.LayoutControl1
		ToolTipTitleItem7.Text = "Ver en HA"
		ToolTipItem4.LeftIndent = 6
		ToolTipItem4.Text = "Seleccione el directorio destino"
		ToolTipTitleItem8.LeftIndent = 6
		ToolTipTitleItem8.Text = ""
		SuperToolTip4.Items.Add(ToolTipTitleItem7)
		SuperToolTip4.Items.Add(ToolTipItem4)
		SuperToolTip4.Items.Add(ToolTipSeparatorItem3)
		SuperToolTip4.Items.Add(ToolTipTitleItem8)
		Me.btnVerHA.SuperTip = SuperToolTip4
		Me.btnVerHA.TabIndex = 16
		'
		'btnExportar
		'
		Me.btnExportar.Location = New System.Drawing.Point(194, 84)
		Me.btnExportar.MenuManager = Me.RibbonControl
		Me.btnExportar.Name = "btnExportar"
		Me.btnExportar.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
		Me.btnExportar.Size = New System.Drawing.Size(574, 20)
		Me.btnExportar.StyleController = Me.LayoutControl1
		ToolTipTitleItem9.Text = "Directorio destino"
		ToolTipItem5.LeftIndent = 6
		ToolTipItem5.Text = "Seleccione el directorio destino"
		ToolTipTitleItem10.LeftIndent = 6
		ToolTipTitleItem10.Text = "Ctrl+F1 para más ayuda"
		SuperToolTip5.Items.Add(ToolTipTitleItem9)
		SuperToolTip5.Items.Add(ToolTipItem5)
		SuperToolTip5.Items.Add(ToolTipTitleItem10)
		Me.btnExportar.SuperTip = SuperToolTip5
		Me.btnExportar.TabIndex = 17
		'
		'btnExportrarVersion1
		'
		Me.btnExportrarVersion1.Location = New System.Drawing.Point(194, 108)
		Me.btnExportrarVersion1.MenuManager = Me.RibbonControl
		Me.btnExportrarVersion1.Name = "btnExportrarVersion1"
		Me.btnExportrarVersion1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
		Me.btnExportrarVersion1.Size = New System.Drawing.Size(574, 20)
		Me.btnExportrarVersion1.StyleController = Me.LayoutControl1
		ToolTipTitleItem11.Text = "Directorio destino"
		ToolTipItem6.LeftIndent = 6
		ToolTipItem6.Text = "Seleccione el directorio destino"
		ToolTipTitleItem12.LeftIndent = 6
		ToolTipTitleItem12.Text = "Ctrl+F1 para más ayuda"
		SuperToolTip6.Items.Add(ToolTipTitleItem11)
		SuperToolTip6.Items.Add(ToolTipItem6)
		SuperToolTip6.Items.Add(ToolTipTitleItem12)
		Me.btnExportrarVersion1.SuperTip = SuperToolTip6
		Me.btnExportrarVersion1.TabIndex = 18
		'
		'riDateEdit
		'
		Me.riDateEdit.EditValue = Nothing
		Me.riDateEdit.Location = New System.Drawing.Point(194, 12)
		Me.riDateEdit.MenuManager = Me.RibbonControl
		Me.riDateEdit.Name = "riDateEdit"
		Me.riDateEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
		Me.riDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
		Me.riDateEdit.Properties.Mask.EditMask = String.Empty
		Me.riDateEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.None
		Me.riDateEdit.Size = New System.Drawing.Size(194, 20)
		Me.riDateEdit.StyleController = Me.LayoutControl1
		ToolTipTitleItem13.Text = "Fecha"
		ToolTipItem7.LeftIndent = 6
		ToolTipItem7.Text = "Fecha de venta"
		ToolTipTitleItem14.LeftIndent = 6
		ToolTipTitleItem14.Text = "Ctrl+F1 para más ayuda"
		SuperToolTip7.Items.Add(ToolTipTitleItem13)
		SuperToolTip7.Items.Add(ToolTipItem7)
		SuperToolTip7.Items.Add(ToolTipTitleItem14)
		Me.riDateEdit.SuperTip = SuperToolTip7
		Me.riDateEdit.TabIndex = 19
		'
		'rtDateEdit
		'
		Me.rtDateEdit.EditValue = Nothing
		Me.rtDateEdit.Location = New System.Drawing.Point(574, 12)
		Me.rtDateEdit.MenuManager = Me.RibbonControl
		Me.rtDateEdit.Name = "rtDateEdit"
		Me.rtDateEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
		Me.rtDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
		Me.rtDateEdit.Properties.Mask.EditMask = String.Empty
		Me.rtDateEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.None
		Me.rtDateEdit.Size = New System.Drawing.Size(194, 20)
		Me.rtDateEdit.StyleController = Me.LayoutControl1
		ToolTipTitleItem15.Text = "Fecha"
		ToolTipItem8.LeftIndent = 6
		ToolTipItem8.Text = "Inrtodusca la fecha en que salió del inventario"
		ToolTipTitleItem16.LeftIndent = 6
		ToolTipTitleItem16.Text = "Ctrl+F1 para más ayuda"
		SuperToolTip8.Items.Add(ToolTipTitleItem15)
		SuperToolTip8.Items.Add(ToolTipItem8)
		SuperToolTip8.Items.Add(ToolTipTitleItem16)
		Me.rtDateEdit.SuperTip = SuperToolTip8
		Me.rtDateEdit.TabIndex = 20
		'
		'LayoutControlGroup1
		'
		Me.LayoutControlGroup1.CustomizationFormText = "Root"
		Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
		Me.LayoutControlGroup1.GroupBordersVisible = False
		Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2, Me.LayoutControlItem3, Me.LayoutControlItem4, Me.LayoutControlItem5, Me.LayoutControlItem6, Me.LayoutControlItem7, Me.LayoutControlItem8, Me.LayoutControlItem9, Me.LayoutControlItem10, Me.EmptySpaceItem1, Me.EmptySpaceItem2, Me.LayoutControlItem11, Me.EmptySpaceItem3})
		Me.LayoutControlGroup1.Name = "Root"
		Me.LayoutControlGroup1.Size = New System.Drawing.Size(780, 557)
		Me.LayoutControlGroup1.TextVisible = False
		'
		'LayoutControlItem1
		'
		Me.LayoutControlItem1.Control = Me.GridControl2
		Me.LayoutControlItem1.CustomizationFormText = "GridItem"
		Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 203)
		Me.LayoutControlItem1.Name = "GridItem"
		Me.LayoutControlItem1.Size = New System.Drawing.Size(760, 334)
		Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
		Me.LayoutControlItem1.TextVisible = False
		'
		'LayoutControlItem2
		'
		Me.LayoutControlItem2.Control = Me.Path
		Me.LayoutControlItem2.CustomizationFormText = "Ruta de archivo"
		Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 48)
		Me.LayoutControlItem2.Name = "PathItem"
		Me.LayoutControlItem2.Size = New System.Drawing.Size(760, 24)
		Me.LayoutControlItem2.Text = "Ruta de archivo"
		Me.LayoutControlItem2.TextSize = New System.Drawing.Size(179, 13)
		'
		'LayoutControlItem3
		'
		Me.LayoutControlItem3.Control = Me.FileName
		Me.LayoutControlItem3.CustomizationFormText = "Ver en Hoja de Aplaicación"
		Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 120)
		Me.LayoutControlItem3.Name = "btnVerEnHojaItem"
		Me.LayoutControlItem3.Size = New System.Drawing.Size(380, 24)
		Me.LayoutControlItem3.Text = "Ver en Hoja de Aplaicación"
		Me.LayoutControlItem3.TextSize = New System.Drawing.Size(179, 13)
		'
		'LayoutControlItem4
		'
		Me.LayoutControlItem4.Control = Me.btnVerHA
		Me.LayoutControlItem4.CustomizationFormText = "Exportar"
		Me.LayoutControlItem4.Location = New System.Drawing.Point(380, 120)
		Me.LayoutControlItem4.Name = "btnExportrarItem"
		Me.LayoutControlItem4.Size = New System.Drawing.Size(380, 24)
		Me.LayoutControlItem4.Text = "Exportar"
		Me.LayoutControlItem4.TextSize = New System.Drawing.Size(179, 13)
		'
		'LayoutControlItem5
		'
		Me.LayoutControlItem5.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
		Me.LayoutControlItem5.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
		Me.LayoutControlItem5.AppearanceItemCaption.Options.UseFont = True
		Me.LayoutControlItem5.AppearanceItemCaption.Options.UseForeColor = True
		Me.LayoutControlItem5.Control = Me.riSupply
		Me.LayoutControlItem5.CustomizationFormText = "Nombre de archivo"
		Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 24)
		Me.LayoutControlItem5.Name = "FileNameItem"
		Me.LayoutControlItem5.Size = New System.Drawing.Size(760, 24)
		Me.LayoutControlItem5.Text = "Nombre de archivo"
		Me.LayoutControlItem5.TextSize = New System.Drawing.Size(179, 13)
		'
		'LayoutControlItem6
		'
		Me.LayoutControlItem6.Control = Me.btnExportar
		Me.LayoutControlItem6.CustomizationFormText = "Seleccionar centro"
		Me.LayoutControlItem6.Location = New System.Drawing.Point(0, 72)
		Me.LayoutControlItem6.Name = "chkSupplyItem"
		Me.LayoutControlItem6.Size = New System.Drawing.Size(760, 24)
		Me.LayoutControlItem6.Text = "Seleccionar centro"
		Me.LayoutControlItem6.TextSize = New System.Drawing.Size(179, 13)
		'
		'LayoutControlItem7
		'
		Me.LayoutControlItem7.Control = Me.btnExportrarVersion1
		Me.LayoutControlItem7.CustomizationFormText = "Exportar versión 1.0"
		Me.LayoutControlItem7.Location = New System.Drawing.Point(0, 96)
		Me.LayoutControlItem7.Name = "btnExportarVersion1"
		Me.LayoutControlItem7.Size = New System.Drawing.Size(760, 24)
		Me.LayoutControlItem7.Text = "Exportar versión 1.0"
		Me.LayoutControlItem7.TextSize = New System.Drawing.Size(179, 13)
		'
		'LayoutControlItem8
		'
		Me.LayoutControlItem8.Control = Me.riDateEdit
		Me.LayoutControlItem8.CustomizationFormText = "FechaItem"
		Me.LayoutControlItem8.Location = New System.Drawing.Point(0, 0)
		Me.LayoutControlItem8.Name = "FechaItem"
		Me.LayoutControlItem8.Size = New System.Drawing.Size(380, 24)
		Me.LayoutControlItem8.Text = "LayoutControlItem1"
		Me.LayoutControlItem8.TextSize = New System.Drawing.Size(179, 13)
		'
		'LayoutControlItem9
		'
		Me.LayoutControlItem9.Control = Me.rtDateEdit
		Me.LayoutControlItem9.CustomizationFormText = "LayoutControlItem2"
		Me.LayoutControlItem9.Location = New System.Drawing.Point(380, 0)
		Me.LayoutControlItem9.Name = "rtDateEditItem"
		Me.LayoutControlItem9.Size = New System.Drawing.Size(380, 24)
		Me.LayoutControlItem9.Text = "LayoutControlItem2"
		Me.LayoutControlItem9.TextSize = New System.Drawing.Size(179, 13)
		'
		'LayoutControlItem10
		'
		Me.LayoutControlItem10.Control = Me.ViewGroupControl1
		Me.LayoutControlItem10.CustomizationFormText = "LayoutControlItem10"
		Me.LayoutControlItem10.Location = New System.Drawing.Point(0, 167)
		Me.LayoutControlItem10.Name = "LayoutControlItem10"
		Me.LayoutControlItem10.Size = New System.Drawing.Size(760, 26)
		Me.LayoutControlItem10.TextSize = New System.Drawing.Size(0, 0)
		Me.LayoutControlItem10.TextVisible = False
		'
		'EmptySpaceItem1
		'
		Me.EmptySpaceItem1.AllowHotTrack = False
		Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
		Me.EmptySpaceItem1.Location = New System.Drawing.Point(190, 144)
		Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
		Me.EmptySpaceItem1.Size = New System.Drawing.Size(190, 23)
		Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
		'
		'EmptySpaceItem2
		'
		Me.EmptySpaceItem2.AllowHotTrack = False
		Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
		Me.EmptySpaceItem2.Location = New System.Drawing.Point(380, 144)
		Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
		Me.EmptySpaceItem2.Size = New System.Drawing.Size(380, 23)
		Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
		'
		'LayoutControlItem11
		'
		Me.LayoutControlItem11.Control = Me.chkHasta
		Me.LayoutControlItem11.CustomizationFormText = "LayoutControlItem11"
		Me.LayoutControlItem11.Location = New System.Drawing.Point(0, 144)
		Me.LayoutControlItem11.Name = "LayoutControlItem11"
		Me.LayoutControlItem11.Size = New System.Drawing.Size(190, 23)
		Me.LayoutControlItem11.TextSize = New System.Drawing.Size(0, 0)
		Me.LayoutControlItem11.TextVisible = False
		'
		'EmptySpaceItem3
		'
		Me.EmptySpaceItem3.AllowHotTrack = False
		Me.EmptySpaceItem3.CustomizationFormText = "EmptySpaceItem3"
		Me.EmptySpaceItem3.Location = New System.Drawing.Point(0, 193)
		Me.EmptySpaceItem3.Name = "EmptySpaceItem3"
		Me.EmptySpaceItem3.Size = New System.Drawing.Size(760, 10)
		Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
		'
		'BookExportForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(780, 718)
		Me.IsMdiContainer = True
		Me.Name = "BookExportForm"
		Me.Text = "Generales"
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
		CType(Me.chkHasta.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ViewGroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ViewGroupControl1.ResumeLayout(False)
		CType(Me.chkSegundos.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.chkJue.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.chkSup.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.chkLun.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.chkMar.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.chkMie.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.riSupply.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.FileName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Path.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GridControl2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.RepositoryItemCheckEdit7, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.RepositoryItemMemoEdit1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.RepositoryItemHyperLinkEdit1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.RepositoryItemCheckEdit4, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.RepositoryItemCheckEdit5, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.RepositoryItemCheckEdit6, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.RepositoryItemCheckEdit8, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.btnVerHA.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.btnExportar.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.btnExportrarVersion1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.riDateEdit.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.riDateEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.rtDateEdit.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.rtDateEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

End Class
