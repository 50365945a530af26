' Holds the design-time half of a DevExpress ribbon form that lists CFDI records: ribbon pages,
' groups and buttons, two grid controls with several alternative views and their columns, filter
' editors for dates, company, status and page, and wait and progress indicators, next to the
' working state the form keeps (data tables, current filter, flags, a project id, a connection
' string and a log buffer). The constructor runs InitializeComponent, which builds and wires the
' control fields, and Dispose tears down the component container before handing off to the base
' ribbon form. Reference fields without an initializer, controls included, stay Nothing until
' something assigns them.
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class CfdiImportRibbonForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms

    ''' <summary>
    ''' None of the controls below are declared WithEvents, so no Handles clause can bind to them.
    ''' Every event on these fields has to be attached with AddHandler instead.
    ''' </summary>
    Private _buttonRefresh As DevExpress.XtraBars.BarButtonItem
    Private _buttonExport As DevExpress.XtraBars.BarButtonItem
    Private _buttonPrint As DevExpress.XtraBars.BarButtonItem
    Private _buttonClose As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' A RibbonPage only hosts RibbonPageGroups, and a BarButtonItem shows on the ribbon only once
    ''' a link to it is added to some group's ItemLinks, so declaring a button field alone puts
    ''' nothing on screen.
    ''' </summary>
    Private _mainRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Private _mainPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _buttonSendEmail As DevExpress.XtraBars.BarButtonItem
    Private _buttonDownloadXml As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' Bar items and editors pick their icons by index from these three image collections (small,
    ''' large and menu), so inserting or reordering images in one collection shifts the icon of
    ''' every item that refers to a later index.
    ''' </summary>
    Private _imageCollectionSmall As DevExpress.Utils.ImageCollection
    ''' <summary>
    ''' A GridControl displays exactly one MainView at a time. The GridView, BandedGridView,
    ''' LayoutView and AdvBandedGridView fields in this class are alternative views, and each one
    ''' keeps its own column collection.
    ''' </summary>
    Private _invoiceGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Private _filterPanel As DevExpress.XtraEditors.PanelControl
    Private _imageCollectionLarge As DevExpress.Utils.ImageCollection
    ''' <summary>
    ''' The status combo box returns Nothing from EditValue while no item is selected, so reading it
    ''' as a string needs a Nothing check first.
    ''' </summary>
    Private _statusComboBox As DevExpress.XtraEditors.ComboBoxEdit
    Private _periodLabel As DevExpress.XtraEditors.LabelControl
    ''' <summary>
    ''' SpinEdit.Value is a Decimal, so using it as a page number needs a conversion. CInt rounds
    ''' half to even, so 2.5 becomes 2 and 3.5 becomes 4.
    ''' </summary>
    Private _pageSpinEdit As DevExpress.XtraEditors.SpinEdit
    Private _pageLabel As DevExpress.XtraEditors.LabelControl
    Private _applyFilterButton As DevExpress.XtraEditors.SimpleButton
    Private _buttonSettings As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' Each GridColumn belongs to a single view, so showing the same field in another view needs a
    ''' separate column object. That is why Serie, Folio, Uuid, Total and the others recur under
    ''' band, card and detail names further down.
    ''' </summary>
    Private _columnSerie As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnFolio As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnUuid As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnIssueDate As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnTotal As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnCustomer As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnRfc As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnTaxAmount As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnSubtotal As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnCurrency As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnStatusCode As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnCancelDate As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnPaymentMethod As DevExpress.XtraGrid.Columns.GridColumn
    Private _buttonCancelInvoice As DevExpress.XtraBars.BarButtonItem
    Private _columnNotes As DevExpress.XtraGrid.Columns.GridColumn
    Private _invoiceGrid As DevExpress.XtraGrid.GridControl
    Private _buttonCheckStatus As DevExpress.XtraBars.BarButtonItem
    Private _paymentsPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _buttonSendPdf As DevExpress.XtraBars.BarButtonItem
    Private _exportPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _columnAttachment As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnCreatedBy As DevExpress.XtraGrid.Columns.GridColumn
    Private _buttonRefreshList As DevExpress.XtraBars.BarButtonItem
    Private _buttonCopyXml As DevExpress.XtraBars.BarButtonItem
    Private _actionsPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _columnReceiver As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnEmitter As DevExpress.XtraGrid.Columns.GridColumn
    Private _viewPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _buttonShowDetails As DevExpress.XtraBars.BarButtonItem
    Private _columnSelected As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' A repository item is an editor template that any column can take as its ColumnEdit. Changing
    ''' a property on _selectionCheckEdit changes every column that shares it, which is why the
    ''' export and detail grids have check editors of their own.
    ''' </summary>
    Private _selectionCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _columnAuthorized As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnCertificate As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnSatStamp As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' Five fields share this report type (invoice, summary, detail, totals and payment). Each is
    ''' its own reference, so assigning or disposing one leaves the other four as they were.
    ''' </summary>
    Private _cachedInvoiceReport As LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado
    Private _columnOrderNumber As DevExpress.XtraGrid.Columns.GridColumn
    Private _buttonPreview As DevExpress.XtraBars.BarButtonItem
    Private _progressIndicator As LORVAVEX.MINETRA.WinForms.XtraProgressControl
    Private _cachedSummaryReport As LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado
    Private _buttonReprint As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' This second GridControl has its own data binding and MainView, independent of _invoiceGrid.
    ''' _summaryGridView, _detailGridView and _totalsGridView are views that can belong to either
    ''' grid, depending on which control they are registered with.
    ''' </summary>
    Private _summaryGrid As DevExpress.XtraGrid.GridControl
    Private _summaryGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Private ResourceStrings As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _cachedDetailReport As LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado
    ''' <summary>
    ''' A BarSubItem opens a drop-down on the ribbon. The PDF, Excel and CSV export buttons appear
    ''' inside it only through links added to its own item links, and a link in a page group would
    ''' show them there instead.
    ''' </summary>
    Private _menuExportOptions As DevExpress.XtraBars.BarSubItem
    Private _buttonExportPdf As DevExpress.XtraBars.BarButtonItem
    Private _columnLogo As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' The picture repository item lets the logo column render image data inside a cell. A cell
    ''' value that cannot be read as an image shows as an empty picture.
    ''' </summary>
    Private _logoPictureEdit As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Private _cachedTotalsReport As LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado
    Private _buttonExportExcel As DevExpress.XtraBars.BarButtonItem
    Private _cachedPaymentReport As LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado
    Private _buttonExportCsv As DevExpress.XtraBars.BarButtonItem
    Private _columnDueDate As DevExpress.XtraGrid.Columns.GridColumn
    Private _buttonEmailCopy As DevExpress.XtraBars.BarButtonItem
    Private _columnBalance As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' The progress panel sits on the form itself, unlike the screen shown by the splash manager
    ''' below, so it can be shown or hidden from the form's own thread.
    ''' </summary>
    Private _waitPanel As DevExpress.XtraWaitForm.ProgressPanel
    Private _buttonReload As DevExpress.XtraBars.BarButtonItem
    Private _detailGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Private _columnCode As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnPeriod As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnTerm As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnDiscount As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnTaxRate As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnRetention As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnWithholding As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnReference As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnObservation As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' A BandedGridColumn is visible only while it sits in some GridBand's Columns collection. A
    ''' band column that is removed from _headerBand or _secondaryBand disappears from the view even
    ''' if it stays in the view's column list.
    ''' </summary>
    Private _bandedInvoiceView As DevExpress.XtraGrid.Views.BandedGrid.BandedGridView
    Private _headerBand As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Private _bandSerieColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _bandFolioColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _bandDateColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _bandTotalColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _bandTaxColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _bandCustomerColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _bandStatusColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _bandUuidColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _bandNotesColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    ''' <summary>
    ''' Every LayoutViewColumn here has a matching LayoutViewField, nine pairs from Serie through
    ''' Rfc. The column carries the data binding and the field carries its position inside the
    ''' _invoiceCard template, so the two have to be added or removed together.
    ''' </summary>
    Private _cardLayoutView As DevExpress.XtraGrid.Views.Layout.LayoutView
    Private _cardColumnSerie As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _cardFieldSerie As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _cardColumnFolio As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _cardFieldFolio As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _cardColumnDate As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _cardFieldDate As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _cardColumnTotal As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _cardFieldTotal As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _cardColumnCustomer As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _cardFieldCustomer As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _cardColumnStatus As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _cardFieldStatus As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _cardColumnUuid As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _cardFieldUuid As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _cardColumnNotes As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _cardFieldNotes As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _cardColumnRfc As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _cardFieldRfc As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _invoiceCard As DevExpress.XtraGrid.Views.Layout.LayoutViewCard
    ''' <summary>
    ''' In an AdvBandedGridView a column can take several rows inside its band through RowIndex and
    ''' RowCount. The same band layout can therefore look different here than in the plain banded
    ''' view.
    ''' </summary>
    Private _advancedBandedView As DevExpress.XtraGrid.Views.BandedGrid.AdvBandedGridView
    Private _secondaryBand As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Private _bandColumnCode As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _bandColumnTaxAmount As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _bandColumnCurrency As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _bandColumnCancelDate As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _bandColumnPaymentMethod As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _bandColumnReceiver As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _bandColumnEmitter As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _bandColumnAuthorized As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _bandColumnCertificate As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    ''' <summary>
    ''' These nine columns read aggregate fields such as subtotal, tax, count and average from
    ''' whatever table is bound to the totals view. The view shows them as stored and does not
    ''' compute them itself.
    ''' </summary>
    Private _totalsGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Private _columnTotalSubtotal As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnTotalTax As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnTotalRetention As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnTotalDiscount As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnTotalNet As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnTotalPaid As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnTotalPending As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnTotalCount As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnTotalAverage As DevExpress.XtraGrid.Columns.GridColumn
    Private _exportCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _buttonToggleSelection As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' The image combo box repository maps stored status values to display items with images. A
    ''' value that matches none of its items has no image to show.
    ''' </summary>
    Private _statusImageComboBox As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Private _imageCollectionMenu As DevExpress.Utils.ImageCollection
    Private _columnDetailSerie As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnDetailFolio As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnDetailUuid As DevExpress.XtraGrid.Columns.GridColumn
    Private _buttonDetailView As DevExpress.XtraBars.BarButtonItem
    Private _columnDetailDate As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnDetailTotal As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnDetailCustomer As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnDetailStatus As DevExpress.XtraGrid.Columns.GridColumn
    Private _buttonCloseDetail As DevExpress.XtraBars.BarButtonItem
    Private _columnDetailTax As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnDetailNotes As DevExpress.XtraGrid.Columns.GridColumn
    Private _detailCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _columnDetailSelected As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnDetailRfc As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnDetailStatusCode As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' The splash manager runs its wait form on a separate thread, so that form's controls must not
    ''' be touched directly from this form's code, only through the manager's own methods.
    ''' </summary>
    Private _splashManager As DevExpress.XtraSplashScreen.SplashScreenManager
    Private _startDateLabel As DevExpress.XtraEditors.LabelControl
    ''' <summary>
    ''' When a DateEdit is cleared, its EditValue is Nothing while its DateTime property returns
    ''' DateTime.MinValue. A range check that reads DateTime must therefore treat MinValue as no
    ''' date chosen.
    ''' </summary>
    Private _startDateEdit As DevExpress.XtraEditors.DateEdit
    Private _endDateEdit As DevExpress.XtraEditors.DateEdit
    ''' <summary>
    ''' The company look-up returns Nothing from EditValue until a row is picked from its data
    ''' source. Once a row is picked, the value comes from its ValueMember column.
    ''' </summary>
    Private _companyLookUp As DevExpress.XtraEditors.LookUpEdit
    Private _endDateLabel As DevExpress.XtraEditors.LabelControl
    Private _companyLabel As DevExpress.XtraEditors.LabelControl
    Private _columnCompany As DevExpress.XtraGrid.Columns.GridColumn

#Region "Declarations"

    ''' <summary>
    ''' This field and the four below have no initializer, so they are Nothing until assigned, the
    ''' same as the control fields above.
    ''' </summary>
    Private _checkMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection
    Private _permissions As LORVAVEX.EVRERA.Classes.CLS_PERMISOS
    Private _invoiceService As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CLS_Invoices
    Private _generalConfig As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo
    Private _importCfdBal As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_ImportCFDBAL
    ''' <summary>
    ''' Both flags are set to False explicitly, which matches the Boolean default, so any True value
    ''' has to come from an assignment elsewhere in the class.
    ''' </summary>
    Private _guardataCancelled As Boolean = False
    Private _importSucceeded As Boolean = False
    ''' <summary>
    ''' Both tables start empty rather than Nothing. Reading Rows.Count or Columns before the first
    ''' load gives zero instead of a NullReferenceException.
    ''' </summary>
    Private _comprobanteTable As DataTable = New DataTable
    Private _exportTable As DataTable = New DataTable
    ''' <summary>
    ''' Unlike the two tables above, this one starts as Nothing. Test it before reading rows or
    ''' columns until it has been assigned.
    ''' </summary>
    Private _detailTable As DataTable
    ''' <summary>
    ''' This starts as Nothing, not as an empty string. String comparisons and Length calls on it
    ''' need a Nothing check until it is set.
    ''' </summary>
    Private _currentFilter As String
    ''' <summary>
    ''' Zero is also the Integer default, so this value cannot tell whether a project id was never
    ''' set or was set to zero.
    ''' </summary>
    Private _guardataProjectId As Integer = 0
    Private _isExporting As Boolean = False
    ''' <summary>
    ''' Unlike _currentFilter, this starts as String.Empty, so Length returns 0 and string
    ''' comparisons work without a Nothing check before the first assignment.
    ''' </summary>
    Private _ebookConnectionString As String = String.Empty
    ''' <summary>
    ''' This stays Nothing until a StringBuilder is assigned. Calling Append before then throws
    ''' NullReferenceException.
    ''' </summary>
    Private _logBuffer As System.Text.StringBuilder = Nothing

#End Region

    ''' <summary>
    ''' InitializeComponent must stay the first call here. Every control field above is Nothing
    ''' until it runs, so any code added to this constructor has to come after it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'System.Windows.Forms.Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only the disposing path releases the component container. When Dispose runs from the
        ' finalizer (disposing False), other managed objects may already have been finalized and
        ' must not be touched. _components stays Nothing if it was never assigned, hence the check
        ' before disposing it.
        If disposing AndAlso _components IsNot Nothing Then
            ' Disposing the container disposes each component that was added to it, such as the
            ' image collections, while child controls are disposed through the base form's
            ' Controls collection in the call below.
            _components.Dispose()
        End If
        ' This runs on both paths and comes last, so the base form releases its window and its own
        ' resources only after the components it hosts are gone. Removing this call would leak the
        ' base form's resources.
        MyBase.Dispose(disposing)
    End Sub

End Class
