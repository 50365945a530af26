' Declares every control and piece of working state for a ribbon form derived from
' eBookGeneralRibbonForm whose grid, columns and buttons are named for invoices. Because the class
' is partial and designer-generated, these fields are shared with the designer's
' InitializeComponent and with the form's other partial parts. The constructor runs
' InitializeComponent first, and Dispose releases the designer container before the base form's
' own cleanup.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class InvoiceRibbonForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The ribbon buttons are plain Private fields rather than WithEvents, so no method can attach
    ''' to their clicks with a Handles clause. Their events must be wired with AddHandler instead.
    ''' </summary>
    Private _btnRefresh As DevExpress.XtraBars.BarButtonItem
    Private _btnExport As DevExpress.XtraBars.BarButtonItem
    Private _btnPrint As DevExpress.XtraBars.BarButtonItem
    Private _btnSendEmail As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' A single ribbon page holds the main, export, view, import and actions groups that the
    ''' buttons are placed into.
    ''' </summary>
    Private _mainPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Private _mainGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _btnSearch As DevExpress.XtraBars.BarButtonItem
    Private _btnFilter As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' Two image collections, small and large, supply the icons for the ribbon buttons. They are a
    ''' separate collection from the status icons further down.
    ''' </summary>
    Private _imageListSmall As DevExpress.Utils.ImageCollection
    ''' <summary>
    ''' Column fields are only references. A column appears in a view only after it is added to that
    ''' view's Columns collection and made visible.
    ''' </summary>
    Private _gridViewInvoices As DevExpress.XtraGrid.Views.Grid.GridView
    Private _filterPanel As DevExpress.XtraEditors.PanelControl
    Private _imageListLarge As DevExpress.Utils.ImageCollection
    ''' <summary>
    ''' The period combo, row-count spin and apply button sit on the filter panel. They do nothing
    ''' by themselves until code reads their values.
    ''' </summary>
    Private _periodComboBox As DevExpress.XtraEditors.ComboBoxEdit
    Private _periodLabel As DevExpress.XtraEditors.LabelControl
    Private _rowCountSpin As DevExpress.XtraEditors.SpinEdit
    Private _rowCountLabel As DevExpress.XtraEditors.LabelControl
    Private _applyFilterButton As DevExpress.XtraEditors.SimpleButton
    Private _btnClose As DevExpress.XtraBars.BarButtonItem
    Private _colUuid As DevExpress.XtraGrid.Columns.GridColumn
    Private _colSeries As DevExpress.XtraGrid.Columns.GridColumn
    Private _colFolio As DevExpress.XtraGrid.Columns.GridColumn
    Private _colRfc As DevExpress.XtraGrid.Columns.GridColumn
    Private _colIssueDate As DevExpress.XtraGrid.Columns.GridColumn
    Private _colTotal As DevExpress.XtraGrid.Columns.GridColumn
    Private _colStatus As DevExpress.XtraGrid.Columns.GridColumn
    Private _colCancelDate As DevExpress.XtraGrid.Columns.GridColumn
    Private _colXmlPath As DevExpress.XtraGrid.Columns.GridColumn
    Private _colPdfPath As DevExpress.XtraGrid.Columns.GridColumn
    Private _colCurrency As DevExpress.XtraGrid.Columns.GridColumn
    Private _colTax As DevExpress.XtraGrid.Columns.GridColumn
    Private _colClientName As DevExpress.XtraGrid.Columns.GridColumn
    Private _btnCancelInvoice As DevExpress.XtraBars.BarButtonItem
    Private _colCreatedBy As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' This single grid control can host several views at once. Only its main view is shown, and
    ''' the other views can be attached as levels or swapped in as the main view.
    ''' </summary>
    Private _gridInvoices As DevExpress.XtraGrid.GridControl
    Private _btnDownloadXml As DevExpress.XtraBars.BarButtonItem
    Private _exportGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _btnViewPdf As DevExpress.XtraBars.BarButtonItem
    Private _viewGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _colPaymentMethod As DevExpress.XtraGrid.Columns.GridColumn
    Private _colAuthorizedOn As DevExpress.XtraGrid.Columns.GridColumn
    Private _btnValidate As DevExpress.XtraBars.BarButtonItem
    Private _btnImport As DevExpress.XtraBars.BarButtonItem
    Private _importGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _colImportError As DevExpress.XtraGrid.Columns.GridColumn
    Private _colImportDate As DevExpress.XtraGrid.Columns.GridColumn
    Private _actionsGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _btnSelectAll As DevExpress.XtraBars.BarButtonItem
    Private _colSelected As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' The check-box repository item is shared by reference. Any column whose ColumnEdit points to
    ''' it gets the same check-box editor behaviour.
    ''' </summary>
    Private _selectCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _colNotes As DevExpress.XtraGrid.Columns.GridColumn
    Private _colReference As DevExpress.XtraGrid.Columns.GridColumn
    Private _colDueDate As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' There are five fields of the same report type: invoice, cfdi, pdf, xml and ledger. Each is a
    ''' separate reference, so changing one does not affect the others.
    ''' </summary>
    Private _invoiceReport As LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado
    Private _colRecipient As DevExpress.XtraGrid.Columns.GridColumn
    Private _btnPreview As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' The progress control, the progress panel and the splash manager are three distinct busy
    ''' indicators. Each must be shown and hidden on its own.
    ''' </summary>
    Private _progressControl As LORVAVEX.MINETRA.WinForms.XtraProgressControl
    Private _cfdiReport As LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado
    Private _btnRefreshAll As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' A second grid control with its own view, kept apart from the main invoice grid, so its data
    ''' source is set independently.
    ''' </summary>
    Private _gridSummary As DevExpress.XtraGrid.GridControl
    Private _gridViewSummary As DevExpress.XtraGrid.Views.Grid.GridView
    Private _ribbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _pdfReport As LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado
    Private _menuReports As DevExpress.XtraBars.BarSubItem
    Private _btnReportSummary As DevExpress.XtraBars.BarButtonItem
    Private _colPicture As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' The picture repository item is the editor that the picture column renders its cell values
    ''' through.
    ''' </summary>
    Private _pictureEdit As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Private _xmlReport As LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado
    Private _btnEmailInvoice As DevExpress.XtraBars.BarButtonItem
    Private _ledgerReport As LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado
    Private _btnCopy As DevExpress.XtraBars.BarButtonItem
    Private _colAttachment As DevExpress.XtraGrid.Columns.GridColumn
    Private _btnPaste As DevExpress.XtraBars.BarButtonItem
    Private _colTaxId As DevExpress.XtraGrid.Columns.GridColumn
    Private _progressPanel As DevExpress.XtraWaitForm.ProgressPanel
    Private _btnHelp As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' The detail view's nine columns are kept separate from the main view's. A column object
    ''' belongs to exactly one view's collection.
    ''' </summary>
    Private _gridViewDetail As DevExpress.XtraGrid.Views.Grid.GridView
    Private _colDetailCode As DevExpress.XtraGrid.Columns.GridColumn
    Private _colDetailDescription As DevExpress.XtraGrid.Columns.GridColumn
    Private _colDetailQuantity As DevExpress.XtraGrid.Columns.GridColumn
    Private _colDetailUnitPrice As DevExpress.XtraGrid.Columns.GridColumn
    Private _colDetailAmount As DevExpress.XtraGrid.Columns.GridColumn
    Private _colDetailTaxRate As DevExpress.XtraGrid.Columns.GridColumn
    Private _colDetailTaxAmount As DevExpress.XtraGrid.Columns.GridColumn
    Private _colDetailDiscount As DevExpress.XtraGrid.Columns.GridColumn
    Private _colDetailNote As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' The banded view places its columns under one header band. A banded column is displayed only
    ''' while it is assigned to a band.
    ''' </summary>
    Private _bandedViewInvoices As DevExpress.XtraGrid.Views.BandedGrid.BandedGridView
    Private _bandHeader As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Private _colBandCode As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _colBandName As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _colBandDate As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _colBandAmount As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _colBandTax As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _colBandTotal As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _colBandStatus As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _colBandNote As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _colBandUser As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    ''' <summary>
    ''' The layout view shows each record as a card. Every column needs a matching layout field,
    ''' which is why the columns and fields are declared in pairs: first through ninth.
    ''' </summary>
    Private _layoutViewInvoices As DevExpress.XtraGrid.Views.Layout.LayoutView
    Private _layoutColFirst As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _layoutFieldFirst As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _layoutColSecond As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _layoutFieldSecond As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _layoutColThird As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _layoutFieldThird As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _layoutColFourth As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _layoutFieldFourth As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _layoutColFifth As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _layoutFieldFifth As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _layoutColSixth As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _layoutFieldSixth As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _layoutColSeventh As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _layoutFieldSeventh As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _layoutColEighth As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _layoutFieldEighth As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _layoutColNinth As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _layoutFieldNinth As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _layoutCard As DevExpress.XtraGrid.Views.Layout.LayoutViewCard
    ''' <summary>
    ''' The advanced banded view mirrors the plain banded view's nine columns with its own column
    ''' objects. This lets rows be laid out across several lines within the band.
    ''' </summary>
    Private _advancedBandedView As DevExpress.XtraGrid.Views.BandedGrid.AdvBandedGridView
    Private _advancedBand As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Private _advColCode As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _advColName As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _advColDate As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _advColAmount As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _advColTax As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _advColTotal As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _advColStatus As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _advColNote As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _advColUser As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    ''' <summary>
    ''' The archive view has its own check-box editor, so its selection state does not share an
    ''' editor with the main grid's selection column.
    ''' </summary>
    Private _gridViewArchive As DevExpress.XtraGrid.Views.Grid.GridView
    Private _colArchiveCode As DevExpress.XtraGrid.Columns.GridColumn
    Private _colArchiveName As DevExpress.XtraGrid.Columns.GridColumn
    Private _colArchiveDate As DevExpress.XtraGrid.Columns.GridColumn
    Private _colArchiveAmount As DevExpress.XtraGrid.Columns.GridColumn
    Private _colArchiveTax As DevExpress.XtraGrid.Columns.GridColumn
    Private _colArchiveTotal As DevExpress.XtraGrid.Columns.GridColumn
    Private _colArchiveStatus As DevExpress.XtraGrid.Columns.GridColumn
    Private _colArchiveNote As DevExpress.XtraGrid.Columns.GridColumn
    Private _colArchiveUser As DevExpress.XtraGrid.Columns.GridColumn
    Private _archiveCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _btnArchive As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' The image combo maps status values to pictures from the status image collection. Cells show
    ''' an icon only for values present in its items.
    ''' </summary>
    Private _statusImageCombo As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Private _imageListStatus As DevExpress.Utils.ImageCollection
    Private _colStatusIcon As DevExpress.XtraGrid.Columns.GridColumn
    Private _splashManager As DevExpress.XtraSplashScreen.SplashScreenManager

    ''' <summary>
    ''' The check-mark selection helper is held beside the grid it serves, so code can read the
    ''' checked rows from it.
    ''' </summary>
    Private _gridSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection
    ''' <summary>
    ''' Representa a los permisos del usuario logeado en el Satélite
    ''' </summary>
    ''' <remarks></remarks>
    Private _permissions As LORVAVEX.EVRERA.Classes.CLS_PERMISOS
    ''' <summary>
    ''' The service, configuration and import business-layer objects are left unassigned here. Each
    ''' one is Nothing until code on another partial part sets it.
    ''' </summary>
    Private _invoiceService As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CLS_Invoices
    Private _generalConfig As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo
    Private _importBal As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_ImportCFDBAL
    ''' <summary>
    ''' The cancellation, busy and importing flags all start False. Code that sets one must reset it
    ''' on every path, including failures, or the form stays in that mode.
    ''' </summary>
    Private _isCancellation As Boolean = False
    Private _isBusy As Boolean = False
    ''' <summary>
    ''' Built empty at construction, so the table is never Nothing, even before any rows are loaded
    ''' into it.
    ''' </summary>
    Private _invoiceTable As DataTable = New DataTable
    ''' <summary>
    ''' Declared with no initializer, so the folder is Nothing until it is assigned. Check it before
    ''' using it as a path.
    ''' </summary>
    Private _currentFolder As String
    ''' <summary>
    ''' Starts at zero until a real value is assigned.
    ''' </summary>
    Private _guardataProjectId As Integer = 0
    Private _isImporting As Boolean = False
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so string operations on it do not throw
    ''' before it is set.
    ''' </summary>
    Private _ebookConnectionString As String = String.Empty
    ''' <summary>
    ''' Starts as Nothing, so the log builder must be created before anything is appended to it.
    ''' </summary>
    Private _logBuilder As System.Text.StringBuilder = Nothing

    ''' <summary>
    ''' InitializeComponent must run before any other code touches the control fields, because it is
    ''' what creates and links them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Marked DebuggerNonUserCode, so when Just My Code is enabled the debugger steps over this
    ''' method.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False the call comes from finalization, where managed objects must not
        ' be touched. The container may also be Nothing if the designer created no components
        ' needing it.
        If disposing AndAlso _components IsNot Nothing Then
            ' Disposing the container releases every component the designer registered in it, such
            ' as image collections and repository items.
            _components.Dispose()
        End If
        ' Called on both paths, whether disposing is True or False, and only after the container
        ' is released, so the base form always finishes its own cleanup last.
        MyBase.Dispose(disposing)
    End Sub

End Class
