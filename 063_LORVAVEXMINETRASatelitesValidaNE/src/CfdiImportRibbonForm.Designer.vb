Partial Public NotInheritable Class CfdiImportRibbonForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private _components As System.ComponentModel.IContainer

    Friend WithEvents XtraGridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn5 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn6 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn7 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn8 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents DetailsGridColumnMarcarImportar As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents XtraGridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn17 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemCheckEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents DetailsGridColumn1Marca As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn9 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn10 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn11 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn12 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn13 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn14 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn15 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFechaContabilizacion As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn35 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn23 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn30 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn22 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn16 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn21 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn109 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn27 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn18 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemCheckEdit3 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents GridColumn24 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn25 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn26 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn28 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn29 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn31 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn32 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn33 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn34 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn36 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn37 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn38 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn39 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn40 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn41 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn42 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn19 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn20 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn43 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn53 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LayoutView2 As DevExpress.XtraGrid.Views.Layout.LayoutView
    Friend WithEvents LayoutViewColumn1 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents LayoutViewField1 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutViewColumn2 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents LayoutViewField2 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutViewColumn3 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents LayoutViewField3 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutViewColumn4 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents LayoutViewField4 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutViewColumn5 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents LayoutViewField5 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutViewColumn6 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents LayoutViewField6 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutViewColumn7 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents LayoutViewField7 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutViewColumn8 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents LayoutViewField8 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutViewColumn9 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents LayoutViewField9 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutViewCard1 As DevExpress.XtraGrid.Views.Layout.LayoutViewCard
    Friend WithEvents gvTareas As DevExpress.XtraGrid.Views.BandedGrid.AdvBandedGridView
    Friend WithEvents GridBand1 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents bandedGridColumn1 As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents bandedGridColumn2 As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents bandedGridColumn3 As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents bandedGridColumn4 As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents bandedGridColumn5 As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents bandedGridColumn6 As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents bandedGridColumn7 As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents bandedGridColumn8 As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents bandedGridColumn9 As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents advBandedGridView1 As DevExpress.XtraGrid.Views.BandedGrid.BandedGridView
    Friend WithEvents GridBand2 As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Friend WithEvents bandedGridColumn10 As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents bandedGridColumn11 As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents bandedGridColumn12 As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents bandedGridColumn13 As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents bandedGridColumn14 As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents bandedGridColumn15 As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents bandedGridColumn16 As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents bandedGridColumn17 As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents bandedGridColumn18 As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn44 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn45 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn46 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn47 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn48 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn49 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn50 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn51 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn52 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents StatusImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents RepositoryItemPictureEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Friend WithEvents RibbonTimesheet As DevExpress.Utils.ImageCollection
    Friend WithEvents GeneralRibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barButtonItem2 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barButtonItem3 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barButtonItem4 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barButtonItemVerFactura As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barButtonItem12 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barButtonItem14 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup3 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents barButtonItem23 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barButtonItemImportarError As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barButtonItemImportarDatosPrevio As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barButtonItemRebuild As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents barButtonItem15 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup5 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents barSubItemPrint As DevExpress.XtraBars.BarSubItem
    Friend WithEvents tsbImprimirListado As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents tsbImprimirGrupo As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents tsbImprimirDocumento As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup4 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents barButtonItemExcel As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents tsbImportarExcel As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents tsbExportarexcel As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents tsbExportarpdf As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents tsmi_eliminar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup6 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents barButtonItem5 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barButtonItem6 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents GeneralLargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents PanelControl3 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents LabelControl9 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents TituloListInputEdit As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LabelControl8 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents toDateEdit1 As DevExpress.XtraEditors.DateEdit
    Friend WithEvents FromDateEdit1 As DevExpress.XtraEditors.DateEdit
    Friend WithEvents ComboBoxEdit4 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents textDeEdit1 As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents SimpleButtonFiltrar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents barButtonItem24 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents XtraProgressControl1 As LORVAVEX.MINETRA.WinForms.XtraProgressControl
    Friend WithEvents GridControlf As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridViewf As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ProgressPanel2 As DevExpress.XtraWaitForm.ProgressPanel
    Friend WithEvents SplashScreenManager11 As DevExpress.XtraSplashScreen.SplashScreenManager

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim GridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Dim superToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim toolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim toolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim toolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim toolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim superToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim toolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim toolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim toolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim toolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim superToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim toolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim toolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim toolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim toolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim superToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim toolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim toolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim toolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim toolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim superToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim toolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim toolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim toolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim toolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim superToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim toolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim toolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim toolTipSeparatorItem6 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim toolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim superToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim toolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim toolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim toolTipSeparatorItem7 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim toolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CfdiImportRibbonForm))
        Me.XtraGridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn8 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.DetailsGridColumnMarcarImportar = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.XtraGridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn17 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.DetailsGridColumn1Marca = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn9 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn10 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn11 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn12 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn13 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn14 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn15 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFechaContabilizacion = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn35 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn23 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn30 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn22 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn16 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn21 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn109 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn27 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn18 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridColumn24 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn25 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn26 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn28 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn29 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn31 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn32 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn33 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn34 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn36 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn37 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn38 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn39 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn40 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn41 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn42 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn19 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn20 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn43 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn53 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LayoutView2 = New DevExpress.XtraGrid.Views.Layout.LayoutView()
        Me.LayoutViewColumn1 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewField1 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewColumn2 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewField2 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewColumn3 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewField3 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewColumn4 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewField4 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewColumn5 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewField5 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewColumn6 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewField6 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewColumn7 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewField7 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewColumn8 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewField8 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewColumn9 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewField9 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewCard1 = New DevExpress.XtraGrid.Views.Layout.LayoutViewCard()
        Me.gvTareas = New DevExpress.XtraGrid.Views.BandedGrid.AdvBandedGridView()
        Me.GridBand1 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.bandedGridColumn1 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.bandedGridColumn2 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.bandedGridColumn3 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.bandedGridColumn4 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.bandedGridColumn5 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.bandedGridColumn6 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.bandedGridColumn7 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.bandedGridColumn8 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.bandedGridColumn9 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.advBandedGridView1 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridView()
        Me.GridBand2 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.bandedGridColumn10 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.bandedGridColumn11 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.bandedGridColumn12 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.bandedGridColumn13 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.bandedGridColumn14 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.bandedGridColumn15 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.bandedGridColumn16 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.bandedGridColumn17 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.bandedGridColumn18 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn44 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn45 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn46 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn47 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn48 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn49 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn50 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn51 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn52 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.StatusImageCollection = New DevExpress.Utils.ImageCollection(Me._components)
        Me.RepositoryItemPictureEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.RibbonTimesheet = New DevExpress.Utils.ImageCollection(Me._components)
        Me.GeneralRibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.barButtonItem2 = New DevExpress.XtraBars.BarButtonItem()
        Me.barButtonItem3 = New DevExpress.XtraBars.BarButtonItem()
        Me.barButtonItem4 = New DevExpress.XtraBars.BarButtonItem()
        Me.barButtonItemVerFactura = New DevExpress.XtraBars.BarButtonItem()
        Me.barButtonItem12 = New DevExpress.XtraBars.BarButtonItem()
        Me.barButtonItem14 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.barButtonItem23 = New DevExpress.XtraBars.BarButtonItem()
        Me.barButtonItemImportarError = New DevExpress.XtraBars.BarButtonItem()
        Me.barButtonItemImportarDatosPrevio = New DevExpress.XtraBars.BarButtonItem()
        Me.barButtonItemRebuild = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.barButtonItem15 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup5 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.barSubItemPrint = New DevExpress.XtraBars.BarSubItem()
        Me.tsbImprimirListado = New DevExpress.XtraBars.BarButtonItem()
        Me.tsbImprimirGrupo = New DevExpress.XtraBars.BarButtonItem()
        Me.tsbImprimirDocumento = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup4 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.barButtonItemExcel = New DevExpress.XtraBars.BarButtonItem()
        Me.tsbImportarExcel = New DevExpress.XtraBars.BarButtonItem()
        Me.tsbExportarexcel = New DevExpress.XtraBars.BarButtonItem()
        Me.tsbExportarpdf = New DevExpress.XtraBars.BarButtonItem()
        Me.tsmi_eliminar = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup6 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.barButtonItem5 = New DevExpress.XtraBars.BarButtonItem()
        Me.barButtonItem6 = New DevExpress.XtraBars.BarButtonItem()
        Me.GeneralLargeImageCollection = New DevExpress.Utils.ImageCollection(Me._components)
        Me.PanelControl3 = New DevExpress.XtraEditors.PanelControl()
        Me.LabelControl9 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.TituloListInputEdit = New DevExpress.XtraEditors.LookUpEdit()
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        Me.toDateEdit1 = New DevExpress.XtraEditors.DateEdit()
        Me.FromDateEdit1 = New DevExpress.XtraEditors.DateEdit()
        Me.ComboBoxEdit4 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.textDeEdit1 = New DevExpress.XtraEditors.SpinEdit()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.SimpleButtonFiltrar = New DevExpress.XtraEditors.SimpleButton()
        Me.barButtonItem24 = New DevExpress.XtraBars.BarButtonItem()
        Me.XtraProgressControl1 = New LORVAVEX.MINETRA.WinForms.XtraProgressControl()
        Me.GridControlf = New DevExpress.XtraGrid.GridControl()
        Me.GridViewf = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.ProgressPanel2 = New DevExpress.XtraWaitForm.ProgressPanel()
        Me.SplashScreenManager11 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.WaitForm1), True, True)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XtraGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XtraGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewCard1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvTareas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.advBandedGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemPictureEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RibbonTimesheet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GeneralLargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl3.SuspendLayout()
        CType(Me.TituloListInputEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.toDateEdit1.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.toDateEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FromDateEdit1.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FromDateEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit4.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.textDeEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControlf, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewf, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarButtonItem1, Me.barButtonItem2, Me.barButtonItem3, Me.barButtonItem4, Me.barButtonItemExcel, Me.tsbImportarExcel, Me.barButtonItemImportarDatosPrevio, Me.barButtonItemImportarError, Me.tsbExportarpdf, Me.barButtonItem5, Me.barButtonItem6, Me.barButtonItem15, Me.tsbImprimirGrupo, Me.barButtonItemVerFactura, Me.barSubItemPrint, Me.tsbImprimirListado, Me.tsbImprimirDocumento, Me.barButtonItem23, Me.barButtonItem12, Me.barButtonItemRebuild, Me.barButtonItem14, Me.tsbExportarexcel, Me.tsmi_eliminar})
        Me.RibbonControl.LargeImages = Me.GeneralLargeImageCollection
        Me.RibbonControl.MaxItemId = 37
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.GeneralRibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(1182, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.ProgressPanel2)
        Me.ClientPanel.Controls.Add(Me.GridControlf)
        Me.ClientPanel.Controls.Add(Me.XtraProgressControl1)
        Me.ClientPanel.Controls.Add(Me.GridControl1)
        Me.ClientPanel.Controls.Add(Me.PanelControl3)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(1182, 418)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "PicturePend-01.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "PictureOKFec-01.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "PictureOKBnw-01.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "PictureOKFecG-01.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "PictureError-01.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(5, "PictureWarning-01.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(6, "PictureInformation-01.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(7, "PictureListOK-01.png")
        '
        'XtraGridView1
        '
        Me.XtraGridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2, Me.GridColumn3, Me.GridColumn4, Me.GridColumn5, Me.GridColumn6, Me.GridColumn7, Me.GridColumn8, Me.DetailsGridColumnMarcarImportar})
        Me.XtraGridView1.GridControl = Me.GridControl1
        Me.XtraGridView1.Name = "XtraGridView1"
        Me.XtraGridView1.OptionsMenu.ShowAutoFilterRowItem = False
        Me.XtraGridView1.OptionsView.ShowAutoFilterRow = True
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "Numero"
        Me.GridColumn1.FieldName = "CodFactura"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.OptionsColumn.AllowEdit = False
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "Ruc"
        Me.GridColumn2.FieldName = "Numero"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.OptionsColumn.AllowEdit = False
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "Cliente"
        Me.GridColumn3.FieldName = "FechaCreacion"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.OptionsColumn.AllowEdit = False
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "Base IVA"
        Me.GridColumn4.FieldName = "CodOrganizacion"
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.OptionsColumn.AllowEdit = False
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 1
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = "Base 0%"
        Me.GridColumn5.FieldName = "TipoDoc"
        Me.GridColumn5.Name = "GridColumn5"
        Me.GridColumn5.OptionsColumn.AllowEdit = False
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 2
        '
        'GridColumn6
        '
        Me.GridColumn6.Caption = "IVA"
        Me.GridColumn6.FieldName = "Codigo"
        Me.GridColumn6.Name = "GridColumn6"
        Me.GridColumn6.OptionsColumn.AllowEdit = False
        Me.GridColumn6.Visible = True
        Me.GridColumn6.VisibleIndex = 3
        '
        'GridColumn7
        '
        Me.GridColumn7.Caption = "Total"
        Me.GridColumn7.FieldName = "CodImpuesto"
        Me.GridColumn7.Name = "GridColumn7"
        Me.GridColumn7.OptionsColumn.AllowEdit = False
        '
        'GridColumn8
        '
        Me.GridColumn8.Caption = "Estado"
        Me.GridColumn8.FieldName = "TotalDTO"
        Me.GridColumn8.Name = "GridColumn8"
        Me.GridColumn8.OptionsColumn.AllowEdit = False
        Me.GridColumn8.Visible = True
        Me.GridColumn8.VisibleIndex = 4
        '
        'DetailsGridColumnMarcarImportar
        '
        Me.DetailsGridColumnMarcarImportar.Caption = "Tipo"
        Me.DetailsGridColumnMarcarImportar.ColumnEdit = Me.RepositoryItemCheckEdit1
        Me.DetailsGridColumnMarcarImportar.FieldName = "EstadoRecogida"
        Me.DetailsGridColumnMarcarImportar.Name = "DetailsGridColumnMarcarImportar"
        Me.DetailsGridColumnMarcarImportar.OptionsColumn.AllowEdit = False
        Me.DetailsGridColumnMarcarImportar.Visible = True
        Me.DetailsGridColumnMarcarImportar.VisibleIndex = 5
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.RepositoryItemCheckEdit1.ImageOptions.ImageChecked = ImageResources.Warning
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        GridLevelNode1.LevelTemplate = Me.XtraGridView1
        GridLevelNode1.RelationName = "Tareas"
        Me.GridControl1.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.GridControl1.Location = New System.Drawing.Point(0, 39)
        Me.GridControl1.MainView = Me.gvTareas
        Me.GridControl1.MenuManager = Me.RibbonControl
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit2})
        Me.GridControl1.Size = New System.Drawing.Size(1182, 379)
        Me.GridControl1.TabIndex = 1
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvTareas, Me.advBandedGridView1, Me.LayoutView2, Me.XtraGridView2, Me.GridView1, Me.XtraGridView1})
        '
        'XtraGridView2
        '
        Me.XtraGridView2.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn17, Me.DetailsGridColumn1Marca, Me.GridColumn9, Me.GridColumn10, Me.GridColumn11, Me.GridColumn12, Me.GridColumn13, Me.GridColumn14, Me.GridColumn15, Me.GridColumnFechaContabilizacion, Me.GridColumn35, Me.GridColumn23, Me.GridColumn30, Me.GridColumn22, Me.GridColumn16, Me.GridColumn21, Me.GridColumn109, Me.GridColumn27, Me.GridColumn18, Me.GridColumn24, Me.GridColumn25, Me.GridColumn26, Me.GridColumn28, Me.GridColumn29, Me.GridColumn31, Me.GridColumn32, Me.GridColumn33, Me.GridColumn34, Me.GridColumn36, Me.GridColumn37, Me.GridColumn38, Me.GridColumn39, Me.GridColumn40, Me.GridColumn41, Me.GridColumn42, Me.GridColumn19, Me.GridColumn20, Me.GridColumn43, Me.GridColumn53})
        Me.XtraGridView2.GridControl = Me.GridControl1
        Me.XtraGridView2.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Contabilizado", Me.GridColumn36, String.Empty), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Base15%", Me.GridColumn15, "{0:#,##0.00}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "BaseImp1", Me.GridColumn35, "{0:#,##0.00}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "VlrImpIva", Me.GridColumn23, "{0:#,##0.00}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Base0%", Me.GridColumn30, "{0:#,##0.00}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "ImporteTotal", Me.GridColumn22, "{0:#,##0.00}")})
        Me.XtraGridView2.Name = "XtraGridView2"
        Me.XtraGridView2.OptionsView.ShowFooter = True
        '
        'GridColumn17
        '
        Me.GridColumn17.Caption = "Sit."
        Me.GridColumn17.ColumnEdit = Me.RepositoryItemCheckEdit2
        Me.GridColumn17.FieldName = "EstadoSat"
        Me.GridColumn17.Name = "GridColumn17"
        Me.GridColumn17.OptionsColumn.AllowEdit = False
        Me.GridColumn17.OptionsColumn.ReadOnly = True
        Me.GridColumn17.Visible = True
        Me.GridColumn17.VisibleIndex = 0
        Me.GridColumn17.Width = 114
        '
        'RepositoryItemCheckEdit2
        '
        Me.RepositoryItemCheckEdit2.AutoHeight = False
        Me.RepositoryItemCheckEdit2.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.RepositoryItemCheckEdit2.DisplayValueChecked = "x"
        Me.RepositoryItemCheckEdit2.DisplayValueGrayed = ""
        Me.RepositoryItemCheckEdit2.DisplayValueUnchecked = " "
        Me.RepositoryItemCheckEdit2.ImageOptions.ImageChecked = ImageResources.PictureOKFec_01
        Me.RepositoryItemCheckEdit2.ImageOptions.ImageGrayed = ImageResources.PictureOKFecG_01
        Me.RepositoryItemCheckEdit2.ImageOptions.ImageUnchecked = ImageResources.Warning
        Me.RepositoryItemCheckEdit2.Name = "RepositoryItemCheckEdit2"
        '
        'DetailsGridColumn1Marca
        '
        Me.DetailsGridColumn1Marca.Caption = "*"
        Me.DetailsGridColumn1Marca.FieldName = "Marca"
        Me.DetailsGridColumn1Marca.Name = "DetailsGridColumn1Marca"
        Me.DetailsGridColumn1Marca.Visible = True
        Me.DetailsGridColumn1Marca.VisibleIndex = 1
        Me.DetailsGridColumn1Marca.Width = 54
        '
        'GridColumn9
        '
        Me.GridColumn9.Caption = "IVA"
        Me.GridColumn9.FieldName = "TIpoDoc"
        Me.GridColumn9.Name = "GridColumn9"
        Me.GridColumn9.OptionsColumn.AllowEdit = False
        Me.GridColumn9.OptionsColumn.ReadOnly = True
        Me.GridColumn9.Visible = True
        Me.GridColumn9.VisibleIndex = 2
        Me.GridColumn9.Width = 52
        '
        'GridColumn10
        '
        Me.GridColumn10.Caption = "Estado"
        Me.GridColumn10.FieldName = "Comprobante"
        Me.GridColumn10.Name = "GridColumn10"
        Me.GridColumn10.OptionsColumn.AllowEdit = False
        Me.GridColumn10.OptionsColumn.ReadOnly = True
        Me.GridColumn10.Visible = True
        Me.GridColumn10.VisibleIndex = 3
        Me.GridColumn10.Width = 52
        '
        'GridColumn11
        '
        Me.GridColumn11.Caption = "Primaria"
        Me.GridColumn11.FieldName = "IdFactura"
        Me.GridColumn11.Name = "GridColumn11"
        Me.GridColumn11.OptionsColumn.AllowEdit = False
        Me.GridColumn11.OptionsColumn.ReadOnly = True
        Me.GridColumn11.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count)})
        Me.GridColumn11.Visible = True
        Me.GridColumn11.VisibleIndex = 4
        Me.GridColumn11.Width = 52
        '
        'GridColumn12
        '
        Me.GridColumn12.Caption = "Folio"
        Me.GridColumn12.FieldName = "NumFolio"
        Me.GridColumn12.Name = "GridColumn12"
        Me.GridColumn12.OptionsColumn.AllowEdit = False
        Me.GridColumn12.OptionsColumn.ReadOnly = True
        Me.GridColumn12.Visible = True
        Me.GridColumn12.VisibleIndex = 5
        Me.GridColumn12.Width = 52
        '
        'GridColumn13
        '
        Me.GridColumn13.Caption = "Fecha"
        Me.GridColumn13.FieldName = "FechaEmision"
        Me.GridColumn13.Name = "GridColumn13"
        Me.GridColumn13.OptionsColumn.AllowEdit = False
        Me.GridColumn13.OptionsColumn.ReadOnly = True
        Me.GridColumn13.Visible = True
        Me.GridColumn13.VisibleIndex = 6
        Me.GridColumn13.Width = 52
        '
        'GridColumn14
        '
        Me.GridColumn14.Caption = "Nombre"
        Me.GridColumn14.FieldName = "NombreEmisor"
        Me.GridColumn14.Name = "GridColumn14"
        Me.GridColumn14.OptionsColumn.AllowEdit = False
        Me.GridColumn14.OptionsColumn.ReadOnly = True
        Me.GridColumn14.Visible = True
        Me.GridColumn14.VisibleIndex = 7
        Me.GridColumn14.Width = 68
        '
        'GridColumn15
        '
        Me.GridColumn15.Caption = "ValorMasImp"
        Me.GridColumn15.DisplayFormat.FormatString = "{0:#,##0.00}"
        Me.GridColumn15.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn15.FieldName = "Base15%"
        Me.GridColumn15.Name = "GridColumn15"
        Me.GridColumn15.OptionsColumn.AllowEdit = False
        Me.GridColumn15.OptionsColumn.ReadOnly = True
        Me.GridColumn15.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Base15%", "{0:#,##0.00}")})
        Me.GridColumn15.Visible = True
        Me.GridColumn15.VisibleIndex = 8
        Me.GridColumn15.Width = 52
        '
        'GridColumnFechaContabilizacion
        '
        Me.GridColumnFechaContabilizacion.Caption = "Descuento"
        Me.GridColumnFechaContabilizacion.DisplayFormat.FormatString = "{0:#,##0.00}"
        Me.GridColumnFechaContabilizacion.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnFechaContabilizacion.FieldName = "ValorDescuento"
        Me.GridColumnFechaContabilizacion.Name = "GridColumnFechaContabilizacion"
        Me.GridColumnFechaContabilizacion.OptionsColumn.AllowEdit = False
        Me.GridColumnFechaContabilizacion.OptionsColumn.ReadOnly = True
        Me.GridColumnFechaContabilizacion.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Descuento", "{0:#,##0.00}")})
        Me.GridColumnFechaContabilizacion.Visible = True
        Me.GridColumnFechaContabilizacion.VisibleIndex = 9
        Me.GridColumnFechaContabilizacion.Width = 52
        '
        'GridColumn35
        '
        Me.GridColumn35.Caption = "Base Imp."
        Me.GridColumn35.DisplayFormat.FormatString = "{0:#,##0.00}"
        Me.GridColumn35.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn35.FieldName = "BaseImp1"
        Me.GridColumn35.Name = "GridColumn35"
        Me.GridColumn35.OptionsColumn.AllowEdit = False
        Me.GridColumn35.OptionsColumn.ReadOnly = True
        Me.GridColumn35.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "BaseImp1", "{0:#,##0.00}")})
        Me.GridColumn35.Visible = True
        Me.GridColumn35.VisibleIndex = 10
        Me.GridColumn35.Width = 52
        '
        'GridColumn23
        '
        Me.GridColumn23.Caption = "Iva Trasladado"
        Me.GridColumn23.DisplayFormat.FormatString = "{0:#,##0.00}"
        Me.GridColumn23.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn23.FieldName = "VlrImpIva"
        Me.GridColumn23.Name = "GridColumn23"
        Me.GridColumn23.OptionsColumn.AllowEdit = False
        Me.GridColumn23.OptionsColumn.ReadOnly = True
        Me.GridColumn23.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Ice", "{0:#,##0.00}")})
        Me.GridColumn23.Width = 59
        '
        'GridColumn30
        '
        Me.GridColumn30.Caption = "Iva Cero"
        Me.GridColumn30.DisplayFormat.FormatString = "{0:#,##0.00}"
        Me.GridColumn30.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn30.FieldName = "Base0%"
        Me.GridColumn30.Name = "GridColumn30"
        Me.GridColumn30.OptionsColumn.AllowEdit = False
        Me.GridColumn30.OptionsColumn.ReadOnly = True
        Me.GridColumn30.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "ValorImp", "{0:#,##0.00}")})
        Me.GridColumn30.Width = 59
        '
        'GridColumn22
        '
        Me.GridColumn22.Caption = "TotalGeneral"
        Me.GridColumn22.DisplayFormat.FormatString = "{0:#,##0.00}"
        Me.GridColumn22.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn22.FieldName = "ImporteTotal"
        Me.GridColumn22.Name = "GridColumn22"
        Me.GridColumn22.OptionsColumn.AllowEdit = False
        Me.GridColumn22.OptionsColumn.ReadOnly = True
        Me.GridColumn22.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "ImporteTotal", "{0:#,##0.00}")})
        Me.GridColumn22.Visible = True
        Me.GridColumn22.VisibleIndex = 11
        Me.GridColumn22.Width = 52
        '
        'GridColumn16
        '
        Me.GridColumn16.Caption = "Ret. IVA"
        Me.GridColumn16.DisplayFormat.FormatString = "{0:#,##0.00}"
        Me.GridColumn16.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn16.FieldName = "ValorRetIva"
        Me.GridColumn16.Name = "GridColumn16"
        Me.GridColumn16.OptionsColumn.AllowEdit = False
        Me.GridColumn16.OptionsColumn.ReadOnly = True
        Me.GridColumn16.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "ValorRetIva", "{0:#,##0.00}")})
        Me.GridColumn16.Width = 43
        '
        'GridColumn21
        '
        Me.GridColumn21.Caption = "Ret. ISR"
        Me.GridColumn21.DisplayFormat.FormatString = "{0:#,##0.00}"
        Me.GridColumn21.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn21.FieldName = "ValorRetIsr"
        Me.GridColumn21.Name = "GridColumn21"
        Me.GridColumn21.OptionsColumn.AllowEdit = False
        Me.GridColumn21.OptionsColumn.ReadOnly = True
        Me.GridColumn21.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "RetencionIsr", "{0:#,##0.00}")})
        Me.GridColumn21.Width = 43
        '
        'GridColumn109
        '
        Me.GridColumn109.Caption = "IEPS"
        Me.GridColumn109.DisplayFormat.FormatString = "{0:#,##0.00}"
        Me.GridColumn109.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn109.FieldName = "ValorICE"
        Me.GridColumn109.Name = "GridColumn109"
        Me.GridColumn109.OptionsColumn.AllowEdit = False
        Me.GridColumn109.OptionsColumn.ReadOnly = True
        Me.GridColumn109.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Ieps", "{0:#,##0.00}")})
        Me.GridColumn109.Width = 43
        '
        'GridColumn27
        '
        Me.GridColumn27.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn27.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn27.Caption = "Impresión"
        Me.GridColumn27.FieldName = "Impreso"
        Me.GridColumn27.Name = "GridColumn27"
        Me.GridColumn27.OptionsColumn.AllowEdit = False
        Me.GridColumn27.OptionsColumn.ReadOnly = True
        Me.GridColumn27.Visible = True
        Me.GridColumn27.VisibleIndex = 12
        Me.GridColumn27.Width = 48
        '
        'GridColumn18
        '
        Me.GridColumn18.Caption = "Cancelado"
        Me.GridColumn18.ColumnEdit = Me.RepositoryItemCheckEdit3
        Me.GridColumn18.FieldName = "EsCancelado"
        Me.GridColumn18.Name = "GridColumn18"
        Me.GridColumn18.OptionsColumn.AllowEdit = False
        Me.GridColumn18.OptionsColumn.ReadOnly = True
        Me.GridColumn18.Visible = True
        Me.GridColumn18.VisibleIndex = 16
        Me.GridColumn18.Width = 90
        '
        'RepositoryItemCheckEdit3
        '
        Me.RepositoryItemCheckEdit3.AutoHeight = False
        Me.RepositoryItemCheckEdit3.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.RepositoryItemCheckEdit3.ImageOptions.ImageChecked = ImageResources.PictureOKFec_01
        Me.RepositoryItemCheckEdit3.Name = "RepositoryItemCheckEdit3"
        Me.RepositoryItemCheckEdit3.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        '
        'GridColumn24
        '
        Me.GridColumn24.Caption = "Cliente"
        Me.GridColumn24.FieldName = "RfcCliente"
        Me.GridColumn24.Name = "GridColumn24"
        Me.GridColumn24.Width = 30
        '
        'GridColumn25
        '
        Me.GridColumn25.Caption = "#"
        Me.GridColumn25.FieldName = "Consecutivo"
        Me.GridColumn25.Name = "GridColumn25"
        Me.GridColumn25.Width = 50
        '
        'GridColumn26
        '
        Me.GridColumn26.Caption = "Identificacion"
        Me.GridColumn26.FieldName = "IdReceptor"
        Me.GridColumn26.Name = "GridColumn26"
        Me.GridColumn26.OptionsColumn.AllowEdit = False
        Me.GridColumn26.OptionsColumn.AllowShowHide = False
        Me.GridColumn26.OptionsColumn.AllowSize = False
        Me.GridColumn26.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn26.OptionsColumn.ReadOnly = True
        Me.GridColumn26.Width = 30
        '
        'GridColumn28
        '
        Me.GridColumn28.Caption = "Retencion"
        Me.GridColumn28.FieldName = "OrigenEmision"
        Me.GridColumn28.Name = "GridColumn28"
        Me.GridColumn28.OptionsColumn.AllowEdit = False
        Me.GridColumn28.OptionsColumn.ReadOnly = True
        Me.GridColumn28.ToolTip = "Numero de Autorización SRI"
        Me.GridColumn28.Width = 59
        '
        'GridColumn29
        '
        Me.GridColumn29.Caption = "Numero"
        Me.GridColumn29.FieldName = "Numero"
        Me.GridColumn29.Name = "GridColumn29"
        Me.GridColumn29.OptionsColumn.AllowEdit = False
        Me.GridColumn29.OptionsColumn.ReadOnly = True
        '
        'GridColumn31
        '
        Me.GridColumn31.Caption = "TipoBien104_"
        Me.GridColumn31.FieldName = "Identifacion"
        Me.GridColumn31.Name = "GridColumn31"
        Me.GridColumn31.OptionsColumn.AllowEdit = False
        Me.GridColumn31.OptionsColumn.ReadOnly = True
        Me.GridColumn31.Width = 50
        '
        'GridColumn32
        '
        Me.GridColumn32.Caption = "Doc.Secundario"
        Me.GridColumn32.DisplayFormat.FormatString = "{0:#,##0.00}"
        Me.GridColumn32.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn32.FieldName = "Comprobadoras"
        Me.GridColumn32.Name = "GridColumn32"
        Me.GridColumn32.OptionsColumn.AllowEdit = False
        Me.GridColumn32.OptionsColumn.ReadOnly = True
        Me.GridColumn32.Width = 40
        '
        'GridColumn33
        '
        Me.GridColumn33.Caption = "#Doc.Secundario"
        Me.GridColumn33.FieldName = "Comprobadores"
        Me.GridColumn33.Name = "GridColumn33"
        Me.GridColumn33.OptionsColumn.AllowEdit = False
        Me.GridColumn33.OptionsColumn.ReadOnly = True
        Me.GridColumn33.Width = 50
        '
        'GridColumn34
        '
        Me.GridColumn34.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn34.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn34.Caption = "Imprimir"
        Me.GridColumn34.FieldName = "VecesImpreso"
        Me.GridColumn34.Name = "GridColumn34"
        Me.GridColumn34.OptionsColumn.AllowEdit = False
        Me.GridColumn34.OptionsColumn.ReadOnly = True
        Me.GridColumn34.UnboundType = DevExpress.Data.UnboundColumnType.[Integer]
        Me.GridColumn34.Visible = True
        Me.GridColumn34.VisibleIndex = 14
        Me.GridColumn34.Width = 57
        '
        'GridColumn36
        '
        Me.GridColumn36.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn36.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn36.Caption = "Contabilizar"
        Me.GridColumn36.ColumnEdit = Me.RepositoryItemCheckEdit3
        Me.GridColumn36.FieldName = "Contabilizado"
        Me.GridColumn36.Name = "GridColumn36"
        Me.GridColumn36.OptionsColumn.AllowEdit = False
        Me.GridColumn36.OptionsColumn.ReadOnly = True
        Me.GridColumn36.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum)})
        Me.GridColumn36.Visible = True
        Me.GridColumn36.VisibleIndex = 13
        Me.GridColumn36.Width = 62
        '
        'GridColumn37
        '
        Me.GridColumn37.Caption = "Valor"
        Me.GridColumn37.ColumnEdit = Me.RepositoryItemCheckEdit3
        Me.GridColumn37.FieldName = "Valor2"
        Me.GridColumn37.Name = "GridColumn37"
        Me.GridColumn37.OptionsColumn.AllowEdit = False
        Me.GridColumn37.OptionsColumn.ReadOnly = True
        Me.GridColumn37.Visible = True
        Me.GridColumn37.VisibleIndex = 15
        Me.GridColumn37.Width = 90
        '
        'GridColumn38
        '
        Me.GridColumn38.Caption = "CodMoneda"
        Me.GridColumn38.FieldName = "Codmoneda"
        Me.GridColumn38.Name = "GridColumn38"
        Me.GridColumn38.OptionsColumn.AllowEdit = False
        Me.GridColumn38.OptionsColumn.ReadOnly = True
        Me.GridColumn38.Visible = True
        Me.GridColumn38.VisibleIndex = 17
        Me.GridColumn38.Width = 113
        '
        'GridColumn39
        '
        Me.GridColumn39.Caption = "ValorComercial"
        Me.GridColumn39.FieldName = "ValorTotal"
        Me.GridColumn39.Name = "GridColumn39"
        Me.GridColumn39.OptionsColumn.AllowEdit = False
        Me.GridColumn39.OptionsColumn.ReadOnly = True
        '
        'GridColumn40
        '
        Me.GridColumn40.Caption = "TipoImpuesto"
        Me.GridColumn40.FieldName = "CodTipoImpuesto"
        Me.GridColumn40.Name = "GridColumn40"
        Me.GridColumn40.OptionsColumn.AllowEdit = False
        Me.GridColumn40.OptionsColumn.ReadOnly = True
        Me.GridColumn40.Width = 111
        '
        'GridColumn41
        '
        Me.GridColumn41.Caption = "Porcentaje"
        Me.GridColumn41.FieldName = "PorcentajeTasaIva"
        Me.GridColumn41.Name = "GridColumn41"
        Me.GridColumn41.OptionsColumn.AllowEdit = False
        Me.GridColumn41.OptionsColumn.ReadOnly = True
        Me.GridColumn41.Width = 150
        '
        'GridColumn42
        '
        Me.GridColumn42.Caption = "GridColumn42"
        Me.GridColumn42.FieldName = "Valor3"
        Me.GridColumn42.Name = "GridColumn42"
        Me.GridColumn42.OptionsColumn.AllowEdit = False
        Me.GridColumn42.OptionsColumn.ReadOnly = True
        '
        'GridColumn19
        '
        Me.GridColumn19.Caption = "Serie"
        Me.GridColumn19.FieldName = "SerieComprobante"
        Me.GridColumn19.Name = "GridColumn19"
        Me.GridColumn19.OptionsColumn.AllowEdit = False
        Me.GridColumn19.OptionsColumn.ReadOnly = True
        '
        'GridColumn20
        '
        Me.GridColumn20.Caption = "Forma Pago"
        Me.GridColumn20.FieldName = "FormaPago"
        Me.GridColumn20.Name = "GridColumn20"
        Me.GridColumn20.OptionsColumn.AllowEdit = False
        Me.GridColumn20.OptionsColumn.ReadOnly = True
        '
        'GridColumn43
        '
        Me.GridColumn43.Caption = "GridColumn43"
        Me.GridColumn43.FieldName = "MetodoPago"
        Me.GridColumn43.Name = "GridColumn43"
        Me.GridColumn43.Visible = True
        Me.GridColumn43.VisibleIndex = 18
        '
        'GridColumn53
        '
        Me.GridColumn53.Caption = "Uso CFDI"
        Me.GridColumn53.FieldName = "UsoCfdi"
        Me.GridColumn53.Name = "GridColumn53"
        Me.GridColumn53.OptionsColumn.AllowEdit = False
        Me.GridColumn53.OptionsColumn.ReadOnly = True
        '
        'LayoutView2
        '
        Me.LayoutView2.Columns.AddRange(New DevExpress.XtraGrid.Columns.LayoutViewColumn() {Me.LayoutViewColumn1, Me.LayoutViewColumn2, Me.LayoutViewColumn3, Me.LayoutViewColumn4, Me.LayoutViewColumn5, Me.LayoutViewColumn6, Me.LayoutViewColumn7, Me.LayoutViewColumn8, Me.LayoutViewColumn9})
        Me.LayoutView2.GridControl = Me.GridControl1
        Me.LayoutView2.Name = "LayoutView2"
        Me.LayoutView2.TemplateCard = Me.LayoutViewCard1
        '
        'LayoutViewColumn1
        '
        Me.LayoutViewColumn1.Caption = "Numero"
        Me.LayoutViewColumn1.FieldName = "CodFactura"
        Me.LayoutViewColumn1.LayoutViewField = Me.LayoutViewField1
        Me.LayoutViewColumn1.Name = "LayoutViewColumn1"
        Me.LayoutViewColumn1.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField1
        '
        Me.LayoutViewField1.EditorPreferredWidth = 141
        Me.LayoutViewField1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutViewField1.Name = "LayoutViewField1"
        Me.LayoutViewField1.Size = New System.Drawing.Size(203, 20)
        Me.LayoutViewField1.TextSize = New System.Drawing.Size(54, 13)
        '
        'LayoutViewColumn2
        '
        Me.LayoutViewColumn2.Caption = "Ruc"
        Me.LayoutViewColumn2.FieldName = "Numero"
        Me.LayoutViewColumn2.LayoutViewField = Me.LayoutViewField2
        Me.LayoutViewColumn2.Name = "LayoutViewColumn2"
        Me.LayoutViewColumn2.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField2
        '
        Me.LayoutViewField2.EditorPreferredWidth = 141
        Me.LayoutViewField2.Location = New System.Drawing.Point(0, 20)
        Me.LayoutViewField2.Name = "LayoutViewField2"
        Me.LayoutViewField2.Size = New System.Drawing.Size(203, 20)
        Me.LayoutViewField2.TextSize = New System.Drawing.Size(54, 13)
        '
        'LayoutViewColumn3
        '
        Me.LayoutViewColumn3.Caption = "Cliente"
        Me.LayoutViewColumn3.FieldName = "FechaCreacion"
        Me.LayoutViewColumn3.LayoutViewField = Me.LayoutViewField3
        Me.LayoutViewColumn3.Name = "LayoutViewColumn3"
        Me.LayoutViewColumn3.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField3
        '
        Me.LayoutViewField3.EditorPreferredWidth = 141
        Me.LayoutViewField3.Location = New System.Drawing.Point(0, 40)
        Me.LayoutViewField3.Name = "LayoutViewField3"
        Me.LayoutViewField3.Size = New System.Drawing.Size(203, 20)
        Me.LayoutViewField3.TextSize = New System.Drawing.Size(54, 13)
        '
        'LayoutViewColumn4
        '
        Me.LayoutViewColumn4.Caption = "Base IVA"
        Me.LayoutViewColumn4.FieldName = "CodOrganizacion"
        Me.LayoutViewColumn4.LayoutViewField = Me.LayoutViewField4
        Me.LayoutViewColumn4.Name = "LayoutViewColumn4"
        Me.LayoutViewColumn4.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField4
        '
        Me.LayoutViewField4.EditorPreferredWidth = 141
        Me.LayoutViewField4.Location = New System.Drawing.Point(0, 60)
        Me.LayoutViewField4.Name = "LayoutViewField4"
        Me.LayoutViewField4.Size = New System.Drawing.Size(203, 20)
        Me.LayoutViewField4.TextSize = New System.Drawing.Size(54, 13)
        '
        'LayoutViewColumn5
        '
        Me.LayoutViewColumn5.Caption = "Base 0%"
        Me.LayoutViewColumn5.FieldName = "TipoDoc"
        Me.LayoutViewColumn5.LayoutViewField = Me.LayoutViewField5
        Me.LayoutViewColumn5.Name = "LayoutViewColumn5"
        Me.LayoutViewColumn5.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField5
        '
        Me.LayoutViewField5.EditorPreferredWidth = 141
        Me.LayoutViewField5.Location = New System.Drawing.Point(0, 80)
        Me.LayoutViewField5.Name = "LayoutViewField5"
        Me.LayoutViewField5.Size = New System.Drawing.Size(203, 20)
        Me.LayoutViewField5.TextSize = New System.Drawing.Size(54, 13)
        '
        'LayoutViewColumn6
        '
        Me.LayoutViewColumn6.Caption = "IVA"
        Me.LayoutViewColumn6.FieldName = "Codigo"
        Me.LayoutViewColumn6.LayoutViewField = Me.LayoutViewField6
        Me.LayoutViewColumn6.Name = "LayoutViewColumn6"
        Me.LayoutViewColumn6.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField6
        '
        Me.LayoutViewField6.EditorPreferredWidth = 141
        Me.LayoutViewField6.Location = New System.Drawing.Point(0, 100)
        Me.LayoutViewField6.Name = "LayoutViewField6"
        Me.LayoutViewField6.Size = New System.Drawing.Size(203, 20)
        Me.LayoutViewField6.TextSize = New System.Drawing.Size(54, 13)
        '
        'LayoutViewColumn7
        '
        Me.LayoutViewColumn7.Caption = "Total"
        Me.LayoutViewColumn7.FieldName = "CodImpuesto"
        Me.LayoutViewColumn7.LayoutViewField = Me.LayoutViewField7
        Me.LayoutViewColumn7.Name = "LayoutViewColumn7"
        Me.LayoutViewColumn7.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField7
        '
        Me.LayoutViewField7.EditorPreferredWidth = 141
        Me.LayoutViewField7.Location = New System.Drawing.Point(0, 120)
        Me.LayoutViewField7.Name = "LayoutViewField7"
        Me.LayoutViewField7.Size = New System.Drawing.Size(203, 20)
        Me.LayoutViewField7.TextSize = New System.Drawing.Size(54, 13)
        '
        'LayoutViewColumn8
        '
        Me.LayoutViewColumn8.Caption = "Estado"
        Me.LayoutViewColumn8.FieldName = "TotalDTO"
        Me.LayoutViewColumn8.LayoutViewField = Me.LayoutViewField8
        Me.LayoutViewColumn8.Name = "LayoutViewColumn8"
        Me.LayoutViewColumn8.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField8
        '
        Me.LayoutViewField8.EditorPreferredWidth = 141
        Me.LayoutViewField8.Location = New System.Drawing.Point(0, 140)
        Me.LayoutViewField8.Name = "LayoutViewField8"
        Me.LayoutViewField8.Size = New System.Drawing.Size(203, 20)
        Me.LayoutViewField8.TextSize = New System.Drawing.Size(54, 13)
        '
        'LayoutViewColumn9
        '
        Me.LayoutViewColumn9.Caption = "Tipo"
        Me.LayoutViewColumn9.FieldName = "EstadoRecogida"
        Me.LayoutViewColumn9.LayoutViewField = Me.LayoutViewField9
        Me.LayoutViewColumn9.Name = "LayoutViewColumn9"
        Me.LayoutViewColumn9.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField9
        '
        Me.LayoutViewField9.EditorPreferredWidth = 141
        Me.LayoutViewField9.Location = New System.Drawing.Point(0, 160)
        Me.LayoutViewField9.Name = "LayoutViewField9"
        Me.LayoutViewField9.Size = New System.Drawing.Size(203, 20)
        Me.LayoutViewField9.TextSize = New System.Drawing.Size(54, 13)
        '
        'LayoutViewCard1
        '
        Me.LayoutViewCard1.HeaderButtonsLocation = DevExpress.Utils.GroupElementLocation.AfterText
        Me.LayoutViewCard1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutViewField1, Me.LayoutViewField2, Me.LayoutViewField3, Me.LayoutViewField4, Me.LayoutViewField5, Me.LayoutViewField6, Me.LayoutViewField7, Me.LayoutViewField8, Me.LayoutViewField9})
        Me.LayoutViewCard1.Name = "LayoutViewCard1"
        '
        'gvTareas
        '
        Me.gvTareas.Bands.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.GridBand() {Me.GridBand1})
        Me.gvTareas.Columns.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn() {Me.bandedGridColumn1, Me.bandedGridColumn2, Me.bandedGridColumn3, Me.bandedGridColumn4, Me.bandedGridColumn5, Me.bandedGridColumn6, Me.bandedGridColumn7, Me.bandedGridColumn8, Me.bandedGridColumn9})
        Me.gvTareas.GridControl = Me.GridControl1
        Me.gvTareas.Name = "gvTareas"
        '
        'GridBand1
        '
        Me.GridBand1.Caption = "GridBand1"
        Me.GridBand1.Columns.Add(Me.bandedGridColumn1)
        Me.GridBand1.Columns.Add(Me.bandedGridColumn2)
        Me.GridBand1.Columns.Add(Me.bandedGridColumn3)
        Me.GridBand1.Columns.Add(Me.bandedGridColumn4)
        Me.GridBand1.Columns.Add(Me.bandedGridColumn5)
        Me.GridBand1.Columns.Add(Me.bandedGridColumn6)
        Me.GridBand1.Columns.Add(Me.bandedGridColumn7)
        Me.GridBand1.Columns.Add(Me.bandedGridColumn8)
        Me.GridBand1.Columns.Add(Me.bandedGridColumn9)
        Me.GridBand1.Name = "GridBand1"
        Me.GridBand1.VisibleIndex = 0
        Me.GridBand1.Width = 675
        '
        'bandedGridColumn1
        '
        Me.bandedGridColumn1.Caption = "Numero"
        Me.bandedGridColumn1.FieldName = "CodFactura"
        Me.bandedGridColumn1.Name = "bandedGridColumn1"
        Me.bandedGridColumn1.OptionsColumn.AllowEdit = False
        Me.bandedGridColumn1.Visible = True
        '
        'bandedGridColumn2
        '
        Me.bandedGridColumn2.Caption = "Ruc"
        Me.bandedGridColumn2.FieldName = "Numero"
        Me.bandedGridColumn2.Name = "bandedGridColumn2"
        Me.bandedGridColumn2.OptionsColumn.AllowEdit = False
        Me.bandedGridColumn2.Visible = True
        '
        'bandedGridColumn3
        '
        Me.bandedGridColumn3.Caption = "Cliente"
        Me.bandedGridColumn3.FieldName = "FechaCreacion"
        Me.bandedGridColumn3.Name = "bandedGridColumn3"
        Me.bandedGridColumn3.OptionsColumn.AllowEdit = False
        Me.bandedGridColumn3.Visible = True
        '
        'bandedGridColumn4
        '
        Me.bandedGridColumn4.Caption = "Base IVA"
        Me.bandedGridColumn4.FieldName = "CodOrganizacion"
        Me.bandedGridColumn4.Name = "bandedGridColumn4"
        Me.bandedGridColumn4.OptionsColumn.AllowEdit = False
        Me.bandedGridColumn4.Visible = True
        '
        'bandedGridColumn5
        '
        Me.bandedGridColumn5.Caption = "Base 0%"
        Me.bandedGridColumn5.FieldName = "TipoDoc"
        Me.bandedGridColumn5.Name = "bandedGridColumn5"
        Me.bandedGridColumn5.OptionsColumn.AllowEdit = False
        Me.bandedGridColumn5.Visible = True
        '
        'bandedGridColumn6
        '
        Me.bandedGridColumn6.Caption = "IVA"
        Me.bandedGridColumn6.FieldName = "Codigo"
        Me.bandedGridColumn6.Name = "bandedGridColumn6"
        Me.bandedGridColumn6.OptionsColumn.AllowEdit = False
        Me.bandedGridColumn6.Visible = True
        '
        'bandedGridColumn7
        '
        Me.bandedGridColumn7.Caption = "Total"
        Me.bandedGridColumn7.FieldName = "CodImpuesto"
        Me.bandedGridColumn7.Name = "bandedGridColumn7"
        Me.bandedGridColumn7.OptionsColumn.AllowEdit = False
        Me.bandedGridColumn7.Visible = True
        '
        'bandedGridColumn8
        '
        Me.bandedGridColumn8.Caption = "Estado"
        Me.bandedGridColumn8.FieldName = "TotalDTO"
        Me.bandedGridColumn8.Name = "bandedGridColumn8"
        Me.bandedGridColumn8.OptionsColumn.AllowEdit = False
        Me.bandedGridColumn8.Visible = True
        '
        'bandedGridColumn9
        '
        Me.bandedGridColumn9.Caption = "Tipo"
        Me.bandedGridColumn9.FieldName = "EstadoRecogida"
        Me.bandedGridColumn9.Name = "bandedGridColumn9"
        Me.bandedGridColumn9.OptionsColumn.AllowEdit = False
        Me.bandedGridColumn9.Visible = True
        '
        'advBandedGridView1
        '
        Me.advBandedGridView1.Bands.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.GridBand() {Me.GridBand2})
        Me.advBandedGridView1.Columns.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn() {Me.bandedGridColumn10, Me.bandedGridColumn11, Me.bandedGridColumn12, Me.bandedGridColumn13, Me.bandedGridColumn14, Me.bandedGridColumn15, Me.bandedGridColumn16, Me.bandedGridColumn17, Me.bandedGridColumn18})
        Me.advBandedGridView1.GridControl = Me.GridControl1
        Me.advBandedGridView1.Name = "advBandedGridView1"
        '
        'GridBand2
        '
        Me.GridBand2.Caption = "GridBand1"
        Me.GridBand2.Columns.Add(Me.bandedGridColumn10)
        Me.GridBand2.Columns.Add(Me.bandedGridColumn11)
        Me.GridBand2.Columns.Add(Me.bandedGridColumn12)
        Me.GridBand2.Columns.Add(Me.bandedGridColumn13)
        Me.GridBand2.Columns.Add(Me.bandedGridColumn14)
        Me.GridBand2.Columns.Add(Me.bandedGridColumn15)
        Me.GridBand2.Columns.Add(Me.bandedGridColumn16)
        Me.GridBand2.Columns.Add(Me.bandedGridColumn17)
        Me.GridBand2.Columns.Add(Me.bandedGridColumn18)
        Me.GridBand2.Name = "GridBand2"
        Me.GridBand2.VisibleIndex = 0
        Me.GridBand2.Width = 675
        '
        'bandedGridColumn10
        '
        Me.bandedGridColumn10.Caption = "Numero"
        Me.bandedGridColumn10.FieldName = "CodFactura"
        Me.bandedGridColumn10.Name = "bandedGridColumn10"
        Me.bandedGridColumn10.OptionsColumn.AllowEdit = False
        Me.bandedGridColumn10.Visible = True
        '
        'bandedGridColumn11
        '
        Me.bandedGridColumn11.Caption = "Ruc"
        Me.bandedGridColumn11.FieldName = "Numero"
        Me.bandedGridColumn11.Name = "bandedGridColumn11"
        Me.bandedGridColumn11.OptionsColumn.AllowEdit = False
        Me.bandedGridColumn11.Visible = True
        '
        'bandedGridColumn12
        '
        Me.bandedGridColumn12.Caption = "Cliente"
        Me.bandedGridColumn12.FieldName = "FechaCreacion"
        Me.bandedGridColumn12.Name = "bandedGridColumn12"
        Me.bandedGridColumn12.OptionsColumn.AllowEdit = False
        Me.bandedGridColumn12.Visible = True
        '
        'bandedGridColumn13
        '
        Me.bandedGridColumn13.Caption = "Base IVA"
        Me.bandedGridColumn13.FieldName = "CodOrganizacion"
        Me.bandedGridColumn13.Name = "bandedGridColumn13"
        Me.bandedGridColumn13.OptionsColumn.AllowEdit = False
        Me.bandedGridColumn13.Visible = True
        '
        'bandedGridColumn14
        '
        Me.bandedGridColumn14.Caption = "Base 0%"
        Me.bandedGridColumn14.FieldName = "TipoDoc"
        Me.bandedGridColumn14.Name = "bandedGridColumn14"
        Me.bandedGridColumn14.OptionsColumn.AllowEdit = False
        Me.bandedGridColumn14.Visible = True
        '
        'bandedGridColumn15
        '
        Me.bandedGridColumn15.Caption = "IVA"
        Me.bandedGridColumn15.FieldName = "Codigo"
        Me.bandedGridColumn15.Name = "bandedGridColumn15"
        Me.bandedGridColumn15.OptionsColumn.AllowEdit = False
        Me.bandedGridColumn15.Visible = True
        '
        'bandedGridColumn16
        '
        Me.bandedGridColumn16.Caption = "Total"
        Me.bandedGridColumn16.FieldName = "CodImpuesto"
        Me.bandedGridColumn16.Name = "bandedGridColumn16"
        Me.bandedGridColumn16.OptionsColumn.AllowEdit = False
        Me.bandedGridColumn16.Visible = True
        '
        'bandedGridColumn17
        '
        Me.bandedGridColumn17.Caption = "Estado"
        Me.bandedGridColumn17.FieldName = "TotalDTO"
        Me.bandedGridColumn17.Name = "bandedGridColumn17"
        Me.bandedGridColumn17.OptionsColumn.AllowEdit = False
        Me.bandedGridColumn17.Visible = True
        '
        'bandedGridColumn18
        '
        Me.bandedGridColumn18.Caption = "Tipo"
        Me.bandedGridColumn18.FieldName = "EstadoRecogida"
        Me.bandedGridColumn18.Name = "bandedGridColumn18"
        Me.bandedGridColumn18.OptionsColumn.AllowEdit = False
        Me.bandedGridColumn18.Visible = True
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn44, Me.GridColumn45, Me.GridColumn46, Me.GridColumn47, Me.GridColumn48, Me.GridColumn49, Me.GridColumn50, Me.GridColumn51, Me.GridColumn52})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        '
        'GridColumn44
        '
        Me.GridColumn44.Caption = "Numero"
        Me.GridColumn44.FieldName = "CodFactura"
        Me.GridColumn44.Name = "GridColumn44"
        Me.GridColumn44.OptionsColumn.AllowEdit = False
        Me.GridColumn44.Visible = True
        Me.GridColumn44.VisibleIndex = 0
        '
        'GridColumn45
        '
        Me.GridColumn45.Caption = "Ruc"
        Me.GridColumn45.FieldName = "Numero"
        Me.GridColumn45.Name = "GridColumn45"
        Me.GridColumn45.OptionsColumn.AllowEdit = False
        Me.GridColumn45.Visible = True
        Me.GridColumn45.VisibleIndex = 1
        '
        'GridColumn46
        '
        Me.GridColumn46.Caption = "Cliente"
        Me.GridColumn46.FieldName = "FechaCreacion"
        Me.GridColumn46.Name = "GridColumn46"
        Me.GridColumn46.OptionsColumn.AllowEdit = False
        Me.GridColumn46.Visible = True
        Me.GridColumn46.VisibleIndex = 2
        '
        'GridColumn47
        '
        Me.GridColumn47.Caption = "Base IVA"
        Me.GridColumn47.FieldName = "CodOrganizacion"
        Me.GridColumn47.Name = "GridColumn47"
        Me.GridColumn47.OptionsColumn.AllowEdit = False
        Me.GridColumn47.Visible = True
        Me.GridColumn47.VisibleIndex = 3
        '
        'GridColumn48
        '
        Me.GridColumn48.Caption = "Base 0%"
        Me.GridColumn48.FieldName = "TipoDoc"
        Me.GridColumn48.Name = "GridColumn48"
        Me.GridColumn48.OptionsColumn.AllowEdit = False
        Me.GridColumn48.Visible = True
        Me.GridColumn48.VisibleIndex = 4
        '
        'GridColumn49
        '
        Me.GridColumn49.Caption = "IVA"
        Me.GridColumn49.FieldName = "Codigo"
        Me.GridColumn49.Name = "GridColumn49"
        Me.GridColumn49.OptionsColumn.AllowEdit = False
        Me.GridColumn49.Visible = True
        Me.GridColumn49.VisibleIndex = 5
        '
        'GridColumn50
        '
        Me.GridColumn50.Caption = "Total"
        Me.GridColumn50.FieldName = "CodImpuesto"
        Me.GridColumn50.Name = "GridColumn50"
        Me.GridColumn50.OptionsColumn.AllowEdit = False
        Me.GridColumn50.Visible = True
        Me.GridColumn50.VisibleIndex = 6
        '
        'GridColumn51
        '
        Me.GridColumn51.Caption = "Estado"
        Me.GridColumn51.FieldName = "TotalDTO"
        Me.GridColumn51.Name = "GridColumn51"
        Me.GridColumn51.OptionsColumn.AllowEdit = False
        Me.GridColumn51.Visible = True
        Me.GridColumn51.VisibleIndex = 7
        '
        'GridColumn52
        '
        Me.GridColumn52.Caption = "Tipo"
        Me.GridColumn52.FieldName = "EstadoRecogida"
        Me.GridColumn52.Name = "GridColumn52"
        Me.GridColumn52.OptionsColumn.AllowEdit = False
        Me.GridColumn52.Visible = True
        Me.GridColumn52.VisibleIndex = 8
        '
        'StatusImageCollection
        '
        Me.StatusImageCollection.ImageStream = CType(resources.GetObject("StatusImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.StatusImageCollection.Images.SetKeyName(0, "Vigente-16.png")
        Me.StatusImageCollection.Images.SetKeyName(1, "Cancelado-16.png")
        '
        'RepositoryItemPictureEdit1
        '
        Me.RepositoryItemPictureEdit1.Name = "RepositoryItemPictureEdit1"
        Me.RepositoryItemPictureEdit1.NullText = "Sin imagen"
        '
        'RibbonTimesheet
        '
        Me.RibbonTimesheet.ImageStream = CType(resources.GetObject("RibbonTimesheet.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.RibbonTimesheet.Images.SetKeyName(0, "Import-01.png")
        Me.RibbonTimesheet.Images.SetKeyName(1, "Export-01.png")
        Me.RibbonTimesheet.Images.SetKeyName(2, "PictureError-01.png")
        Me.RibbonTimesheet.Images.SetKeyName(3, "PictureWarning-01.png")
        Me.RibbonTimesheet.Images.SetKeyName(4, "PictureInformation-01.png")
        '
        'GeneralRibbonPage1
        '
        Me.GeneralRibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup2, Me.RibbonPageGroup3, Me.RibbonPageGroup1, Me.RibbonPageGroup5, Me.RibbonPageGroup4, Me.RibbonPageGroup6})
        Me.GeneralRibbonPage1.Name = "GeneralRibbonPage1"
        Me.GeneralRibbonPage1.Text = "General"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonItem1)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.barButtonItem2)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.barButtonItem3)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.barButtonItem4)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.barButtonItemVerFactura)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.barButtonItem12)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.barButtonItem14)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Comprobantes"
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "Importar XML"
        Me.BarButtonItem1.Id = 7
        Me.BarButtonItem1.ImageOptions.LargeImageIndex = 16
        Me.BarButtonItem1.Name = "BarButtonItem1"
        toolTipTitleItem1.Text = "Importar comprobantes XML"
        toolTipItem1.LeftIndent = 6
        toolTipItem1.Text = "Importa los comprobantes XML seleccionados."
        toolTipTitleItem2.LeftIndent = 6
        toolTipTitleItem2.Text = "Presione F1 para más ayuda."
        superToolTip1.Items.Add(toolTipTitleItem1)
        superToolTip1.Items.Add(toolTipItem1)
        superToolTip1.Items.Add(toolTipSeparatorItem1)
        superToolTip1.Items.Add(toolTipTitleItem2)
        Me.BarButtonItem1.SuperTip = superToolTip1
        '
        'barButtonItem2
        '
        Me.barButtonItem2.Caption = "Importar Carpeta"
        Me.barButtonItem2.Id = 8
        Me.barButtonItem2.ImageOptions.LargeImageIndex = 17
        Me.barButtonItem2.Name = "barButtonItem2"
        toolTipTitleItem3.Text = "Importar Carpeta"
        toolTipItem2.LeftIndent = 6
        toolTipItem2.Text = "Importa todos los comprobantes XML de una carpeta."
        toolTipTitleItem4.LeftIndent = 6
        toolTipTitleItem4.Text = "Presione F1 para más ayuda."
        superToolTip2.Items.Add(toolTipTitleItem3)
        superToolTip2.Items.Add(toolTipItem2)
        superToolTip2.Items.Add(toolTipSeparatorItem2)
        superToolTip2.Items.Add(toolTipTitleItem4)
        Me.barButtonItem2.SuperTip = superToolTip2
        '
        'barButtonItem3
        '
        Me.barButtonItem3.Caption = "Validar"
        Me.barButtonItem3.Id = 9
        Me.barButtonItem3.ImageOptions.LargeImageIndex = 18
        Me.barButtonItem3.Name = "barButtonItem3"
        toolTipTitleItem5.Text = "Validar comprobantes"
        toolTipItem3.LeftIndent = 6
        toolTipItem3.Text = "Valida los comprobantes seleccionados."
        toolTipTitleItem6.LeftIndent = 6
        toolTipTitleItem6.Text = "Presione F1 para más ayuda."
        superToolTip3.Items.Add(toolTipTitleItem5)
        superToolTip3.Items.Add(toolTipItem3)
        superToolTip3.Items.Add(toolTipSeparatorItem3)
        superToolTip3.Items.Add(toolTipTitleItem6)
        Me.barButtonItem3.SuperTip = superToolTip3
        '
        'barButtonItem4
        '
        Me.barButtonItem4.Caption = "Consultar SAT"
        Me.barButtonItem4.Id = 10
        Me.barButtonItem4.ImageOptions.LargeImageIndex = 15
        Me.barButtonItem4.Name = "barButtonItem4"
        toolTipTitleItem7.Text = "Consultar estado en el SAT"
        toolTipItem4.LeftIndent = 6
        toolTipItem4.Text = "Consulta el estado de los comprobantes en el SAT."
        toolTipTitleItem8.LeftIndent = 6
        toolTipTitleItem8.Text = "Presione F1 para más ayuda."
        superToolTip4.Items.Add(toolTipTitleItem7)
        superToolTip4.Items.Add(toolTipItem4)
        superToolTip4.Items.Add(toolTipSeparatorItem4)
        superToolTip4.Items.Add(toolTipTitleItem8)
        Me.barButtonItem4.SuperTip = superToolTip4
        '
        'barButtonItemVerFactura
        '
        Me.barButtonItemVerFactura.Caption = "Ver Factura"
        Me.barButtonItemVerFactura.Id = 22
        Me.barButtonItemVerFactura.ImageOptions.LargeImageIndex = 29
        Me.barButtonItemVerFactura.Name = "barButtonItemVerFactura"
        '
        'barButtonItem12
        '
        Me.barButtonItem12.Caption = "Eliminar"
        Me.barButtonItem12.Id = 31
        Me.barButtonItem12.ImageOptions.LargeImageIndex = 35
        Me.barButtonItem12.Name = "barButtonItem12"
        '
        'barButtonItem14
        '
        Me.barButtonItem14.Caption = "Enviar Acuse"
        Me.barButtonItem14.Enabled = False
        Me.barButtonItem14.Id = 33
        Me.barButtonItem14.ImageOptions.LargeImageIndex = 19
        Me.barButtonItem14.Name = "barButtonItem14"
        '
        'RibbonPageGroup3
        '
        Me.RibbonPageGroup3.ItemLinks.Add(Me.barButtonItem23)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.barButtonItemImportarError)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.barButtonItemImportarDatosPrevio)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.barButtonItemRebuild)
        Me.RibbonPageGroup3.Name = "RibbonPageGroup3"
        Me.RibbonPageGroup3.Text = "Procesar"
        '
        'barButtonItem23
        '
        Me.barButtonItem23.Caption = "Cargar"
        Me.barButtonItem23.Id = 29
        Me.barButtonItem23.ImageOptions.LargeImageIndex = 10
        Me.barButtonItem23.Name = "barButtonItem23"
        '
        'barButtonItemImportarError
        '
        Me.barButtonItemImportarError.Caption = "Importar Error"
        Me.barButtonItemImportarError.Id = 16
        Me.barButtonItemImportarError.ImageOptions.LargeImageIndex = 21
        Me.barButtonItemImportarError.Name = "barButtonItemImportarError"
        '
        'barButtonItemImportarDatosPrevio
        '
        Me.barButtonItemImportarDatosPrevio.Caption = "Importar Datos Previo"
        Me.barButtonItemImportarDatosPrevio.Id = 13
        Me.barButtonItemImportarDatosPrevio.ImageOptions.LargeImageIndex = 20
        Me.barButtonItemImportarDatosPrevio.Name = "barButtonItemImportarDatosPrevio"
        '
        'barButtonItemRebuild
        '
        Me.barButtonItemRebuild.Caption = "Reconstruir"
        Me.barButtonItemRebuild.Id = 32
        Me.barButtonItemRebuild.Name = "barButtonItemRebuild"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.barButtonItem15)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Contabilizar"
        Me.RibbonPageGroup1.Visible = False
        '
        'barButtonItem15
        '
        Me.barButtonItem15.Caption = "Contabilizar Seleccionados"
        Me.barButtonItem15.Id = 20
        Me.barButtonItem15.ImageOptions.LargeImageIndex = 27
        Me.barButtonItem15.Name = "barButtonItem15"
        '
        'RibbonPageGroup5
        '
        Me.RibbonPageGroup5.ItemLinks.Add(Me.barSubItemPrint)
        Me.RibbonPageGroup5.Name = "RibbonPageGroup5"
        Me.RibbonPageGroup5.Text = "Impresión"
        Me.RibbonPageGroup5.Visible = False
        '
        'barSubItemPrint
        '
        Me.barSubItemPrint.Caption = "Imprimir"
        Me.barSubItemPrint.Description = "Opciones de impresión"
        Me.barSubItemPrint.Hint = "Imprimir listados y documentos"
        Me.barSubItemPrint.Id = 24
        Me.barSubItemPrint.ImageOptions.LargeImageIndex = 31
        Me.barSubItemPrint.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.tsbImprimirListado), New DevExpress.XtraBars.LinkPersistInfo(Me.tsbImprimirGrupo), New DevExpress.XtraBars.LinkPersistInfo(Me.tsbImprimirDocumento)})
        Me.barSubItemPrint.Name = "barSubItemPrint"
        '
        'tsbImprimirListado
        '
        Me.tsbImprimirListado.Caption = "Listado"
        Me.tsbImprimirListado.Description = "Imprime el listado actual"
        Me.tsbImprimirListado.Id = 25
        Me.tsbImprimirListado.ImageOptions.ImageIndex = 6
        Me.tsbImprimirListado.ImageOptions.LargeImageIndex = 32
        Me.tsbImprimirListado.Name = "tsbImprimirListado"
        '
        'tsbImprimirGrupo
        '
        Me.tsbImprimirGrupo.Caption = "Grupo"
        Me.tsbImprimirGrupo.Description = "Imprime el grupo seleccionado"
        Me.tsbImprimirGrupo.Id = 21
        Me.tsbImprimirGrupo.ImageOptions.ImageIndex = 5
        Me.tsbImprimirGrupo.ImageOptions.LargeImageIndex = 33
        Me.tsbImprimirGrupo.Name = "tsbImprimirGrupo"
        '
        'tsbImprimirDocumento
        '
        Me.tsbImprimirDocumento.Caption = "Documento"
        Me.tsbImprimirDocumento.Description = "Imprime el documento seleccionado"
        Me.tsbImprimirDocumento.Id = 28
        Me.tsbImprimirDocumento.ImageOptions.ImageIndex = 7
        Me.tsbImprimirDocumento.ImageOptions.LargeImageIndex = 34
        Me.tsbImprimirDocumento.Name = "tsbImprimirDocumento"
        '
        'RibbonPageGroup4
        '
        Me.RibbonPageGroup4.ItemLinks.Add(Me.barButtonItemExcel)
        Me.RibbonPageGroup4.ItemLinks.Add(Me.tsbImportarExcel)
        Me.RibbonPageGroup4.ItemLinks.Add(Me.tsbExportarexcel)
        Me.RibbonPageGroup4.ItemLinks.Add(Me.tsbExportarpdf)
        Me.RibbonPageGroup4.ItemLinks.Add(Me.tsmi_eliminar)
        Me.RibbonPageGroup4.Name = "RibbonPageGroup4"
        Me.RibbonPageGroup4.Text = "Exportar"
        '
        'barButtonItemExcel
        '
        Me.barButtonItemExcel.Caption = "Excel"
        Me.barButtonItemExcel.Id = 11
        Me.barButtonItemExcel.ImageOptions.LargeImageIndex = 24
        Me.barButtonItemExcel.Name = "barButtonItemExcel"
        toolTipTitleItem9.Text = "Exportar a Excel"
        toolTipItem5.LeftIndent = 6
        toolTipItem5.Text = "Exporta el listado a un libro de Excel."
        toolTipTitleItem10.LeftIndent = 6
        toolTipTitleItem10.Text = "Presione F1 para más ayuda."
        superToolTip5.Items.Add(toolTipTitleItem9)
        superToolTip5.Items.Add(toolTipItem5)
        superToolTip5.Items.Add(toolTipSeparatorItem5)
        superToolTip5.Items.Add(toolTipTitleItem10)
        Me.barButtonItemExcel.SuperTip = superToolTip5
        '
        'tsbImportarExcel
        '
        Me.tsbImportarExcel.Caption = "Importar Excel"
        Me.tsbImportarExcel.Id = 12
        Me.tsbImportarExcel.ImageOptions.LargeImageIndex = 23
        Me.tsbImportarExcel.Name = "tsbImportarExcel"
        toolTipTitleItem11.Text = "Importar desde Excel"
        toolTipItem6.LeftIndent = 6
        toolTipItem6.Text = "Importa datos desde un libro de Excel."
        toolTipTitleItem12.LeftIndent = 6
        toolTipTitleItem12.Text = "Presione F1 para más ayuda."
        superToolTip6.Items.Add(toolTipTitleItem11)
        superToolTip6.Items.Add(toolTipItem6)
        superToolTip6.Items.Add(toolTipSeparatorItem6)
        superToolTip6.Items.Add(toolTipTitleItem12)
        Me.tsbImportarExcel.SuperTip = superToolTip6
        '
        'tsbExportarexcel
        '
        Me.tsbExportarexcel.Caption = "Exportar Excel"
        Me.tsbExportarexcel.Id = 34
        Me.tsbExportarexcel.ImageOptions.LargeImageIndex = 23
        Me.tsbExportarexcel.Name = "tsbExportarexcel"
        toolTipTitleItem13.Text = "Exportar detalle a Excel"
        toolTipItem7.LeftIndent = 6
        toolTipItem7.Text = "Exporta el detalle a un libro de Excel."
        toolTipTitleItem14.LeftIndent = 6
        toolTipTitleItem14.Text = "Presione F1 para más ayuda."
        superToolTip7.Items.Add(toolTipTitleItem13)
        superToolTip7.Items.Add(toolTipItem7)
        superToolTip7.Items.Add(toolTipSeparatorItem7)
        superToolTip7.Items.Add(toolTipTitleItem14)
        Me.tsbExportarexcel.SuperTip = superToolTip7
        '
        'tsbExportarpdf
        '
        Me.tsbExportarpdf.Caption = "Buscar"
        Me.tsbExportarpdf.Id = 17
        Me.tsbExportarpdf.ImageOptions.LargeImageIndex = 22
        Me.tsbExportarpdf.Name = "tsbExportarpdf"
        '
        'tsmi_eliminar
        '
        Me.tsmi_eliminar.Caption = "Descargar"
        Me.tsmi_eliminar.Id = 36
        Me.tsmi_eliminar.ImageOptions.LargeImageIndex = 36
        Me.tsmi_eliminar.Name = "tsmi_eliminar"
        Me.tsmi_eliminar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'RibbonPageGroup6
        '
        Me.RibbonPageGroup6.ItemLinks.Add(Me.barButtonItem5)
        Me.RibbonPageGroup6.ItemLinks.Add(Me.barButtonItem6)
        Me.RibbonPageGroup6.Name = "RibbonPageGroup6"
        Me.RibbonPageGroup6.Text = "Herramientas"
        '
        'barButtonItem5
        '
        Me.barButtonItem5.Caption = "Configurar"
        Me.barButtonItem5.Id = 18
        Me.barButtonItem5.ImageOptions.LargeImageIndex = 26
        Me.barButtonItem5.Name = "barButtonItem5"
        '
        'barButtonItem6
        '
        Me.barButtonItem6.Caption = "Herramienta Externa"
        Me.barButtonItem6.Id = 19
        Me.barButtonItem6.ImageOptions.LargeImageIndex = 25
        Me.barButtonItem6.Name = "barButtonItem6"
        '
        'GeneralLargeImageCollection
        '
        Me.GeneralLargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.GeneralLargeImageCollection.ImageStream = CType(resources.GetObject("GeneralLargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralLargeImageCollection.Images.SetKeyName(0, "Nuevo-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(1, "Abrir-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(2, "Guardar-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(3, "Cerrar-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(4, "Buscar-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(5, "Filtro-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(6, "Actualizar-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(7, "Importar-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(8, "Exportar-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(9, "Imprimir-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(10, "Cargar-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(11, "Borrar-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(12, "Editar-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(13, "Aceptar-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(14, "Cancelar-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(15, "Sat-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(16, "Xml-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(17, "Carpeta-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(18, "Validar-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(19, "Correo-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(20, "DatosPrevio-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(21, "ImportarError-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(22, "Import-01.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(23, "Excel-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(24, "Importar-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(25, "Herramienta-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(26, "Configurar-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(27, "Contabilizar-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(28, "Ayuda-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(29, "Factura-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(30, "Info-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(31, "PictureError-01.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(32, "PictureInformation-01.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(33, "PictureWarning-01.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(34, "PictureListOK-01.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(35, "Eliminar-32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(36, "Descargar-32.png")
        '
        'PanelControl3
        '
        Me.PanelControl3.Controls.Add(Me.LabelControl9)
        Me.PanelControl3.Controls.Add(Me.LabelControl2)
        Me.PanelControl3.Controls.Add(Me.TituloListInputEdit)
        Me.PanelControl3.Controls.Add(Me.LabelControl8)
        Me.PanelControl3.Controls.Add(Me.toDateEdit1)
        Me.PanelControl3.Controls.Add(Me.FromDateEdit1)
        Me.PanelControl3.Controls.Add(Me.ComboBoxEdit4)
        Me.PanelControl3.Controls.Add(Me.LabelControl1)
        Me.PanelControl3.Controls.Add(Me.textDeEdit1)
        Me.PanelControl3.Controls.Add(Me.LabelControl3)
        Me.PanelControl3.Controls.Add(Me.SimpleButtonFiltrar)
        Me.PanelControl3.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl3.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl3.Name = "PanelControl3"
        Me.PanelControl3.Size = New System.Drawing.Size(1182, 39)
        Me.PanelControl3.TabIndex = 0
        '
        'LabelControl9
        '
        Me.LabelControl9.Location = New System.Drawing.Point(16, 11)
        Me.LabelControl9.Name = "LabelControl9"
        Me.LabelControl9.Size = New System.Drawing.Size(40, 13)
        Me.LabelControl9.TabIndex = 17
        Me.LabelControl9.Text = "Empresa:"
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(444, 11)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(50, 13)
        Me.LabelControl2.TabIndex = 16
        Me.LabelControl2.Text = "Hasta:"
        '
        'TituloListInputEdit
        '
        Me.TituloListInputEdit.Location = New System.Drawing.Point(62, 8)
        Me.TituloListInputEdit.MenuManager = Me.RibbonControl
        Me.TituloListInputEdit.Name = "TituloListInputEdit"
        Me.TituloListInputEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.TituloListInputEdit.Properties.NullText = String.Empty
        Me.TituloListInputEdit.Size = New System.Drawing.Size(168, 20)
        Me.TituloListInputEdit.TabIndex = 15
        '
        'LabelControl8
        '
        Me.LabelControl8.Location = New System.Drawing.Point(248, 11)
        Me.LabelControl8.Name = "LabelControl8"
        Me.LabelControl8.Size = New System.Drawing.Size(61, 13)
        Me.LabelControl8.TabIndex = 14
        Me.LabelControl8.Text = "Fecha Desde:"
        '
        'toDateEdit1
        '
        Me.toDateEdit1.EditValue = Nothing
        Me.toDateEdit1.Location = New System.Drawing.Point(500, 8)
        Me.toDateEdit1.MenuManager = Me.RibbonControl
        Me.toDateEdit1.Name = "toDateEdit1"
        Me.toDateEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.toDateEdit1.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.toDateEdit1.Size = New System.Drawing.Size(114, 20)
        Me.toDateEdit1.TabIndex = 13
        '
        'FromDateEdit1
        '
        Me.FromDateEdit1.EditValue = Nothing
        Me.FromDateEdit1.Location = New System.Drawing.Point(315, 8)
        Me.FromDateEdit1.MenuManager = Me.RibbonControl
        Me.FromDateEdit1.Name = "FromDateEdit1"
        Me.FromDateEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.FromDateEdit1.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.FromDateEdit1.Size = New System.Drawing.Size(115, 20)
        Me.FromDateEdit1.TabIndex = 12
        '
        'ComboBoxEdit4
        '
        Me.ComboBoxEdit4.Location = New System.Drawing.Point(1070, 8)
        Me.ComboBoxEdit4.Name = "ComboBoxEdit4"
        Me.ComboBoxEdit4.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit4.Properties.Items.AddRange(New Object() {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"})
        Me.ComboBoxEdit4.Size = New System.Drawing.Size(100, 20)
        Me.ComboBoxEdit4.TabIndex = 11
        Me.ComboBoxEdit4.Visible = False
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(1041, 11)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(23, 13)
        Me.LabelControl1.TabIndex = 10
        Me.LabelControl1.Text = "Mes"
        Me.LabelControl1.Visible = False
        '
        'textDeEdit1
        '
        Me.textDeEdit1.EditValue = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.textDeEdit1.Location = New System.Drawing.Point(974, 8)
        Me.textDeEdit1.Name = "textDeEdit1"
        Me.textDeEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.textDeEdit1.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.textDeEdit1.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.textDeEdit1.Properties.IsFloatValue = False
        Me.textDeEdit1.Properties.Mask.EditMask = "N00"
        Me.textDeEdit1.Properties.MaxLength = 4
        Me.textDeEdit1.Properties.MaxValue = New Decimal(New Integer() {2100, 0, 0, 0})
        Me.textDeEdit1.Properties.MinValue = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.textDeEdit1.Size = New System.Drawing.Size(61, 20)
        Me.textDeEdit1.TabIndex = 9
        Me.textDeEdit1.Visible = False
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(945, 11)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(23, 13)
        Me.LabelControl3.TabIndex = 8
        Me.LabelControl3.Text = "Año"
        Me.LabelControl3.Visible = False
        '
        'SimpleButtonFiltrar
        '
        Me.SimpleButtonFiltrar.Location = New System.Drawing.Point(620, 6)
        Me.SimpleButtonFiltrar.Name = "SimpleButtonFiltrar"
        Me.SimpleButtonFiltrar.Size = New System.Drawing.Size(75, 23)
        Me.SimpleButtonFiltrar.TabIndex = 7
        Me.SimpleButtonFiltrar.Text = "Buscar"
        '
        'barButtonItem24
        '
        Me.barButtonItem24.Caption = "Refrescar"
        Me.barButtonItem24.Id = 30
        Me.barButtonItem24.ImageOptions.ImageIndex = 1
        Me.barButtonItem24.Name = "barButtonItem24"
        '
        'XtraProgressControl1
        '
        Me.XtraProgressControl1.Location = New System.Drawing.Point(315, 133)
        Me.XtraProgressControl1.MaxValue = 100
        Me.XtraProgressControl1.MinValue = 0
        Me.XtraProgressControl1.Name = "XtraProgressControl1"
        Me.XtraProgressControl1.ShowPorcentage = False
        Me.XtraProgressControl1.Size = New System.Drawing.Size(150, 150)
        Me.XtraProgressControl1.Step = 0
        Me.XtraProgressControl1.TabIndex = 7
        Me.XtraProgressControl1.Value = 0
        '
        'GridControlf
        '
        Me.GridControlf.Location = New System.Drawing.Point(0, 404)
        Me.GridControlf.MainView = Me.GridViewf
        Me.GridControlf.MenuManager = Me.RibbonControl
        Me.GridControlf.Name = "GridControlf"
        Me.GridControlf.Size = New System.Drawing.Size(12, 10)
        Me.GridControlf.TabIndex = 8
        Me.GridControlf.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewf})
        Me.GridControlf.Visible = False
        '
        'GridViewf
        '
        Me.GridViewf.GridControl = Me.GridControlf
        Me.GridViewf.Name = "GridViewf"
        '
        'ProgressPanel2
        '
        Me.ProgressPanel2.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.ProgressPanel2.Appearance.Options.UseBackColor = True
        Me.ProgressPanel2.AppearanceCaption.Font = New System.Drawing.Font("Tahoma", 12.0!)
        Me.ProgressPanel2.AppearanceCaption.Options.UseFont = True
        Me.ProgressPanel2.AppearanceDescription.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.ProgressPanel2.AppearanceDescription.Options.UseFont = True
        Me.ProgressPanel2.BarAnimationElementThickness = 2
        Me.ProgressPanel2.Caption = "Por favor espere"
        Me.ProgressPanel2.Description = "Procesando ..."
        Me.ProgressPanel2.Location = New System.Drawing.Point(445, 182)
        Me.ProgressPanel2.Name = "ProgressPanel2"
        Me.ProgressPanel2.Size = New System.Drawing.Size(312, 67)
        Me.ProgressPanel2.TabIndex = 9
        Me.ProgressPanel2.Text = "ProgressPanel2"
        Me.ProgressPanel2.UseWaitCursor = True
        Me.ProgressPanel2.Visible = False
        '
        'SplashScreenManager11
        '
        Me.SplashScreenManager11.ClosingDelay = 500
        '
        'CfdiImportRibbonForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(1182, 579)
        Me.Name = "CfdiImportRibbonForm"
        Me.Text = "Importación de CFDI"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XtraGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XtraGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewCard1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvTareas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.advBandedGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPictureEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RibbonTimesheet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GeneralLargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl3.ResumeLayout(False)
        Me.PanelControl3.PerformLayout()
        CType(Me.TituloListInputEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.toDateEdit1.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.toDateEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FromDateEdit1.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FromDateEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxEdit4.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.textDeEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControlf, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewf, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
