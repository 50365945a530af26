' Declares the state of a DevExpress ribbon form that works with DIOT data. Its controls are
' ribbon bar items, a layout with origin and period combo boxes and a refresh button, a three-page
' tab pane of grid controls, a pivot grid, and a split container. Beside the controls it keeps a
' DIOT business object, company objects, DataTables, DataSets, a DataRelation, two column-name
' arrays and a default origin name taken from an enum. The constructor only calls
' InitializeComponent, and no line here assigns a control field.
Namespace Win.UserInterface

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class DataReportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region " Declaraciones "

    'Requerido por el Diseñador de Windows Forms
    Private _components As System.ComponentModel.IContainer
    ''' <summary>
    ''' These fields are declared without WithEvents, so they cannot appear in a Handles clause.
    ''' Their events have to be attached with AddHandler.
    ''' </summary>
    Private _barButtonGenerate As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' This is the only RibbonPage declared. A RibbonPageGroup shows bar items only through the
    ''' links added to it, so a new button appears in the ribbon only after it is linked into one of
    ''' the four groups.
    ''' </summary>
    Private _ribbonPageMain As DevExpress.XtraBars.Ribbon.RibbonPage
    Private _ribbonGroupMain As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    ''' <summary>
    ''' Bar items raise ItemClick, not Click, so the AddHandler for each of them must target
    ''' ItemClick with a handler that takes ItemClickEventArgs.
    ''' </summary>
    Private _barButtonSave As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' Images in an ImageCollection are addressed by index, so reordering or removing an image
    ''' changes the picture shown by every item that refers to that index.
    ''' </summary>
    Private _imageCollection As DevExpress.Utils.ImageCollection
    ''' <summary>
    ''' A LayoutControl places each hosted control through a LayoutControlItem inside its root
    ''' LayoutControlGroup. That is why the origin, period and refresh controls each have a matching
    ''' layout item field.
    ''' </summary>
    Private _layoutControlMain As DevExpress.XtraLayout.LayoutControl
    ''' <summary>
    ''' A ComboBoxEdit's EditValue is Nothing until an item is selected or a value is assigned, so
    ''' any code that reads the chosen origin or period meets Nothing on a fresh form.
    ''' </summary>
    Private _comboBoxOrigin As DevExpress.XtraEditors.ComboBoxEdit
    Private _comboBoxPeriod As DevExpress.XtraEditors.ComboBoxEdit
    Private _layoutGroupRoot As DevExpress.XtraLayout.LayoutControlGroup
    Private _layoutItemOrigin As DevExpress.XtraLayout.LayoutControlItem
    Private _layoutItemPeriod As DevExpress.XtraLayout.LayoutControlItem
    Private _separatorLine As DevExpress.XtraLayout.SimpleSeparator
    ''' <summary>
    ''' This SimpleButton is separate from the ribbon's _barButtonRefreshData. It raises Click,
    ''' while the bar item raises ItemClick, so each one needs its own AddHandler.
    ''' </summary>
    Private _buttonRefresh As DevExpress.XtraEditors.SimpleButton
    Private _layoutItemButton As DevExpress.XtraLayout.LayoutControlItem
    Private _labelItemTitle As DevExpress.XtraLayout.SimpleLabelItem
    Private _emptySpaceItem As DevExpress.XtraLayout.EmptySpaceItem
    ''' <summary>
    ''' Three TabNavigationPage fields are declared for this TabPane. Only the selected page is
    ''' visible at a time, so controls on the other pages are not drawn until their page is chosen.
    ''' </summary>
    Private _tabPaneMain As DevExpress.XtraBars.Navigation.TabPane
    Private _tabPageFirst As DevExpress.XtraBars.Navigation.TabNavigationPage
    Private _tabPageSecond As DevExpress.XtraBars.Navigation.TabNavigationPage
    Private _layoutItem As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' There are eight GridView fields for three GridControl fields. A GridControl shows one
    ''' MainView, and any extra view is used only when it is registered in the control's LevelTree
    ''' under a relation name to display child rows.
    ''' </summary>
    Private _gridControlMain As DevExpress.XtraGrid.GridControl
    Private _gridViewMain As DevExpress.XtraGrid.Views.Grid.GridView
    Private _gridViewDetail As DevExpress.XtraGrid.Views.Grid.GridView
    Private _gridViewSummary As DevExpress.XtraGrid.Views.Grid.GridView
    Private _gridControlSecond As DevExpress.XtraGrid.GridControl
    Private _gridViewSecond As DevExpress.XtraGrid.Views.Grid.GridView
    Private _gridViewThird As DevExpress.XtraGrid.Views.Grid.GridView
    Private _layoutControlSecond As DevExpress.XtraLayout.LayoutControl
    Private _layoutGroupSecond As DevExpress.XtraLayout.LayoutControlGroup
    Private _layoutItemSecond As DevExpress.XtraLayout.LayoutControlItem
    Private _layoutControlThird As DevExpress.XtraLayout.LayoutControl
    Private _layoutGroupThird As DevExpress.XtraLayout.LayoutControlGroup
    Private _barButtonPrint As DevExpress.XtraBars.BarButtonItem
    Private _barButtonExportExcel As DevExpress.XtraBars.BarButtonItem
    Private _barButtonExportPdf As DevExpress.XtraBars.BarButtonItem
    Private _ribbonGroupActions As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _barButtonDelete As DevExpress.XtraBars.BarButtonItem
    Private _barButtonClose As DevExpress.XtraBars.BarButtonItem
    Private _ribbonGroupView As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _tabPageThird As DevExpress.XtraBars.Navigation.TabNavigationPage
    Private _layoutControlFourth As DevExpress.XtraLayout.LayoutControl
    Private _gridControlThird As DevExpress.XtraGrid.GridControl
    Private _gridViewFourth As DevExpress.XtraGrid.Views.Grid.GridView
    Private _layoutGroupFourth As DevExpress.XtraLayout.LayoutControlGroup
    Private _layoutItemFourth As DevExpress.XtraLayout.LayoutControlItem
    Private _gridViewFifth As DevExpress.XtraGrid.Views.Grid.GridView
    Private _buttonAccept As DevExpress.XtraEditors.SimpleButton
    Private _buttonCancel As DevExpress.XtraEditors.SimpleButton
    Private _layoutItemAccept As DevExpress.XtraLayout.LayoutControlItem
    Private _layoutItemCancel As DevExpress.XtraLayout.LayoutControlItem
    Private _barButtonNew As DevExpress.XtraBars.BarButtonItem
    Private _barButtonEdit As DevExpress.XtraBars.BarButtonItem
    Private _barButtonRemove As DevExpress.XtraBars.BarButtonItem
    Private _ribbonGroupEdit As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    ''' <summary>
    ''' A BarSubItem opens a dropdown built from the item links added to it. The option buttons
    ''' below appear in that menu only if they are linked to it.
    ''' </summary>
    Private _barSubMenuOptions As DevExpress.XtraBars.BarSubItem
    Private _barButtonOption1 As DevExpress.XtraBars.BarButtonItem
    Private _barButtonOption2 As DevExpress.XtraBars.BarButtonItem
    Private _barButtonOption3 As DevExpress.XtraBars.BarButtonItem
    Private _barButtonOption4 As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' A GridColumn shows values only when its FieldName matches a column of the bound data source.
    ''' A mismatched name gives an empty column rather than an error, so these columns depend on the
    ''' same exact names as the arrays further down.
    ''' </summary>
    Private _columnCode As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnName As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnAmount As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnTax As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnDate As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnType As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnStatus As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnReference As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnRate As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnBase As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnTotal As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnNotes As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnCurrency As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnCountry As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnRfc As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnSupplier As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnBranch As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnAccount As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnDocument As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnQuantity As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnUnit As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnPeriod As DevExpress.XtraGrid.Columns.GridColumn
    Private _gridViewPivotDetail As DevExpress.XtraGrid.Views.Grid.GridView
    Private _columnOrigin As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnSerial As DevExpress.XtraGrid.Columns.GridColumn
    Private _barButtonRefreshData As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' Each PivotGridField binds by FieldName to a source column and sits in the row, column, data
    ''' or filter area. Fields in the data area are summarized, by default with Sum, so amount
    ''' fields moved there add up across every row that falls in a cell.
    ''' </summary>
    Private _pivotGridMain As DevExpress.XtraPivotGrid.PivotGridControl
    Private _pivotFieldCompany As DevExpress.XtraPivotGrid.PivotGridField
    Private _pivotFieldYear As DevExpress.XtraPivotGrid.PivotGridField
    Private _pivotFieldMonth As DevExpress.XtraPivotGrid.PivotGridField
    Private _pivotFieldOperationType As DevExpress.XtraPivotGrid.PivotGridField
    Private _pivotFieldAmount As DevExpress.XtraPivotGrid.PivotGridField
    Private _pivotFieldTaxBase As DevExpress.XtraPivotGrid.PivotGridField
    Private _pivotFieldTaxAmount As DevExpress.XtraPivotGrid.PivotGridField
    Private _pivotFieldWithholding As DevExpress.XtraPivotGrid.PivotGridField
    Private _pivotFieldSupplier As DevExpress.XtraPivotGrid.PivotGridField
    Private _pivotFieldBranch As DevExpress.XtraPivotGrid.PivotGridField
    Private _pivotFieldAccount As DevExpress.XtraPivotGrid.PivotGridField
    Private _pivotFieldDocument As DevExpress.XtraPivotGrid.PivotGridField
    Private _pivotFieldQuantity As DevExpress.XtraPivotGrid.PivotGridField
    Private _pivotFieldUnit As DevExpress.XtraPivotGrid.PivotGridField
    Private _pivotFieldPeriod As DevExpress.XtraPivotGrid.PivotGridField
    Private _pivotFieldOrigin As DevExpress.XtraPivotGrid.PivotGridField
    Private _pivotFieldSerial As DevExpress.XtraPivotGrid.PivotGridField
    Private _pivotFieldCountry As DevExpress.XtraPivotGrid.PivotGridField
    Private _pivotFieldCurrency As DevExpress.XtraPivotGrid.PivotGridField
    Private _pivotFieldRate As DevExpress.XtraPivotGrid.PivotGridField
    Private _pivotFieldNotes As DevExpress.XtraPivotGrid.PivotGridField
    Private _pivotFieldStatus As DevExpress.XtraPivotGrid.PivotGridField
    Private _barButtonFilter As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' A SplitContainerControl divides its area into Panel1 and Panel2 with a movable splitter. A
    ''' control placed in either panel resizes when that splitter moves.
    ''' </summary>
    Private _splitContainerMain As DevExpress.XtraEditors.SplitContainerControl
    Private _layoutControlFifth As DevExpress.XtraLayout.LayoutControl
    Private _layoutGroupFifth As DevExpress.XtraLayout.LayoutControlGroup
    Private _layoutItemFifth As DevExpress.XtraLayout.LayoutControlItem
    Private _layoutControlSixth As DevExpress.XtraLayout.LayoutControl
    Private _layoutGroupSixth As DevExpress.XtraLayout.LayoutControlGroup
    Private _layoutItemSixth As DevExpress.XtraLayout.LayoutControlItem
    Private _layoutItemSeventh As DevExpress.XtraLayout.LayoutControlItem

#Region " Variables Globales "

    Private _backgroundCallback As LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack
    Private _loadingSplash As LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash

    ''' <summary>
    ''' The nested Origen enum of this type is the source of _defaultOriginCfdi further down.
    ''' </summary>
    Private _diotBusiness As LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.DIOT.CLS_DIOT_BAL
    ''' <summary>
    ''' A DataTable can belong to only one DataSet at a time, and adding a table that already
    ''' belongs to another DataSet throws. Either of these tables must be removed from its current
    ''' DataSet, or copied, before it goes into _dataSet or _dataSetDetail for _dataRelationMain.
    ''' </summary>
    Private _reportTable As System.Data.DataTable
    Private _dataTableDetail As System.Data.DataTable
    ''' <summary>
    ''' Both strings start as Nothing. VB concatenation with &amp; treats Nothing as an empty
    ''' string, but calling any String method on them before they are assigned throws
    ''' NullReferenceException.
    ''' </summary>
    Private _currentCompanyName As String
    Private _companyTitle As String
    Private _companyInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
    Private _companyBal As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
    ''' <summary>
    ''' Creating a DataRelation with its default constraints adds a foreign key constraint. Adding
    ''' the relation therefore fails if any existing child row holds a key value that has no
    ''' matching parent row.
    ''' </summary>
    Private _dataSet As System.Data.DataSet
    Private _dataSetDetail As System.Data.DataSet
    ''' <summary>
    ''' ADO.NET requires the parent and child tables of a DataRelation to belong to the same
    ''' DataSet, and adding the relation throws otherwise. The related tables must be placed in one
    ''' DataSet before this relation is created.
    ''' </summary>
    Private _dataRelationMain As System.Data.DataRelation

#End Region

#Region " Variables estaticas "

    ''' <summary>
    ''' These are plain strings, so a renamed or misspelled column in the source data is not caught
    ''' at compile time. Every entry must match the column name exactly as the data provides it. The
    ''' last four names are repeated in _amountColumns.
    ''' </summary>
    Private _keyColumns() As String = {"Id_Proveedor", _
     "Proveedor", _
     "TipoOperacion", _
     "Cve_PaisProveedor", _
     "Cve_IdFiscalExtr_Proveedor", _
     "Cve_NacimientoProveedor", _
     "Cve_NacionalidadProveedor"}

    ''' <summary>
    ''' Despite the field name, every entry here is a supplier identity or address column, not a
    ''' monetary one. Four names also appear in _keyColumns, so renaming any of them means changing
    ''' both lists.
    ''' </summary>
    Private _amountColumns() As String = {"Numero", _
     "Cve_TipoTercero", _
     "NombreProveedor", _
     "ApPaterno", _
     "ApMaterno", _
     "CalleProveedor", _
     "NoExtProveedor", _
     "NoIntProveedor", _
     "ColoniaProveedor", _
     "MunicipioProveedor", _
     "CiudadProveedor", _
     "Cve_EntidadFederativa", _
     "Cve_PaisProveedor", _
     "CodigoPostalProveedor", _
     "Cve_IdFiscalExtr_Proveedor", _
     "Cve_NacimientoProveedor", _
     "Cve_NacionalidadProveedor"}

    ''' <summary>
    ''' This field starts as Nothing, so reading any of its members before it is assigned throws
    ''' NullReferenceException.
    ''' </summary>
    Private _diotConfig As LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.DIOT.CLS_ConfigDIOT_Info
    ''' <summary>
    ''' Enum.GetName turns the enum member into its identifier text, so this holds
    ''' "CUENTAS_POR_PAGAR". Renaming that enum member silently changes the string too, and any text
    ''' compared against it would then stop matching.
    ''' </summary>
    Private _defaultOriginCfdi As String = System.[Enum].GetName(GetType(LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.DIOT.CLS_DIOT_BAL.Origen), LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.DIOT.CLS_DIOT_BAL.Origen.CUENTAS_POR_PAGAR)

#End Region

#End Region

    ''' <summary>
    ''' Every designer field above stays Nothing until InitializeComponent runs, so any setup added
    ''' here must come after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class

End Namespace
