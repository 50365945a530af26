' Declares the controls of a ribbon form built on eBookGeneralRibbonForm: ribbon buttons in four
' page groups, year and month combo boxes with a search button, a tab pane with three pages, and
' grid controls that each hold several grid views, arranged by four layout controls. Every field
' is Friend WithEvents, so handlers elsewhere in the partial class can bind with Handles clauses.
' Assigning a new instance to a field moves those handlers to it, and each field stays Nothing
' until it is assigned.
Namespace Forms.DIOT
Partial Class DiotReportForm2
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Ribbon command items; a BarButtonItem raises ItemClick, so its handlers take
    ''' ItemClickEventArgs rather than a plain click.
    ''' </summary>
    Friend WithEvents SaveBatchBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents SaveExcelBarButtonItem As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' An ImageCollection keeps images by index, so reordering it changes which picture any item
    ''' that refers to an index shows.
    ''' </summary>
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    ''' <summary>
    ''' Both combo boxes hold their current choice in EditValue as Object, so code that reads it
    ''' needs a cast.
    ''' </summary>
    Friend WithEvents YearsComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents MonthsComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' Layout-only items with no data: a separator line and filler space inside the layout group.
    ''' </summary>
    Friend WithEvents SimpleSeparator1 As DevExpress.XtraLayout.SimpleSeparator
    Friend WithEvents SearchSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CompanySimpleLabelItem As DevExpress.XtraLayout.SimpleLabelItem
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    ''' <summary>
    ''' A TabPane shows one TabNavigationPage at a time; SelectedPage tells which one is visible.
    ''' </summary>
    Friend WithEvents OperacionTabPane As DevExpress.XtraBars.Navigation.TabPane
    Friend WithEvents FacturasTabNavigationPage As DevExpress.XtraBars.Navigation.TabNavigationPage
    Friend WithEvents DIOTTabNavigationPage As DevExpress.XtraBars.Navigation.TabNavigationPage
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' One GridControl can own several views, and every GridView field here is a separate object
    ''' whether or not it is the control's main view.
    ''' </summary>
    Friend WithEvents DIOTGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents PagosGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents NotaDeCreditoGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents DIOTGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents FacturasGridControl As DevExpress.XtraGrid.GridControl
    ''' <summary>
    ''' PagoGridView and PagosGridView, and NotasDeCreditoGridView and NotaDeCreditoGridView, are
    ''' four distinct fields whose names differ by one letter, so check which one a handler uses.
    ''' </summary>
    Friend WithEvents PagoGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents NotasDeCreditoGridView As DevExpress.XtraGrid.Views.Grid.GridView
    ''' <summary>
    ''' Each extra LayoutControl pairs with its own root LayoutControlGroup declared next to it.
    ''' </summary>
    Friend WithEvents LayoutControl2 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControl3 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup3 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents GenerateDIOTButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ShowXMLBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DownLoadXMLBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents IncludeBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ExcludeBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup3 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ComercioExteriorTabNavigationPage As DevExpress.XtraBars.Navigation.TabNavigationPage
    Friend WithEvents LayoutControl4 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents ComercioExteriorGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ComercioExteriorGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LayoutControlGroup4 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents IVAGridView As DevExpress.XtraGrid.Views.Grid.GridView
    ''' <summary>
    ''' SimpleButtons raise Click, unlike the ribbon IncludeBarButtonItem and ExcludeBarButtonItem,
    ''' so they need their own handlers.
    ''' </summary>
    Friend WithEvents IncludeCESimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ExcludeCESimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem10 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem11 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents PreviewBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DownLoadPDFBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents settingsBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup4 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    ''' <summary>
    ''' A BarSubItem opens a dropdown of linked bar items and does not run a command by itself.
    ''' </summary>
    Friend WithEvents seleccionBarSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents MarcarTodosBarButtonItem As DevExpress.XtraBars.BarButtonItem
End Class
End Namespace
