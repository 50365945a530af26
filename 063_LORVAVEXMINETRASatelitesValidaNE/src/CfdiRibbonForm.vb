' Designer-generated partial of a Windows Forms ribbon form built on eBookGeneralRibbonForm,
' declaring the DevExpress ribbon buttons, grids, grid views, columns, editor repositories,
' progress and splash controls it shows, plus a small set of state fields. Construction runs
' InitializeComponent, and Dispose releases the designer container before handing off to the base
' form. The grid views come in several kinds (plain, banded, advanced banded and card layout),
' each with its own column fields. The later regions add business objects, flags, tables and
' counters that start in fixed default states.
<CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class CfdiRibbonForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' InitializeComponent runs here, after the implicit base constructor call and after the field
    ''' initializers, so _dataTable and _twentyThirdBarButton already hold new instances by the time
    ''' the designer code runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose (disposing True), not from the
        ' finalizer path, and only if the container was actually created, since it stays Nothing
        ' when no designer component needed one.
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        ' The base call runs in every case, so the inherited ribbon form frees its own resources
        ' even when _components is Nothing or disposing is False.
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' This field and the other control fields below are declared without New, so each is Nothing
    ''' until it is assigned, and touching one before that raises a NullReferenceException.
    ''' </summary>
    Private _fifthRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _thirteenthBarButton As DevExpress.XtraBars.BarButtonItem
    Private _nineteenthGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _checkEditRepository As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _twentiethGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _twentyFirstGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _twentySecondGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _twentyThirdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _fourteenthBarButton As DevExpress.XtraBars.BarButtonItem
    Private _progressControl As LORVAVEX.MINETRA.WinForms.XtraProgressControl
    Private _fifteenthBarButton As DevExpress.XtraBars.BarButtonItem
    Private _secondGridControl As DevExpress.XtraGrid.GridControl
    Private _secondGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Private _sixthRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _barSubItem As DevExpress.XtraBars.BarSubItem
    Private StringTable As DevExpress.XtraBars.BarButtonItem
    Private _twentyFourthGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _pictureEditRepository As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Private _seventeenthBarButton As DevExpress.XtraBars.BarButtonItem
    Private _eighteenthBarButton As DevExpress.XtraBars.BarButtonItem
    Private _twentyFifthGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _nineteenthBarButton As DevExpress.XtraBars.BarButtonItem
    Private _twentySixthGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _progressPanel As DevExpress.XtraWaitForm.ProgressPanel
    Private _twentiethBarButton As DevExpress.XtraBars.BarButtonItem
    Private _thirdGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Private _twentySeventhGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _twentyEighthGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _twentyNinthGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _thirtiethGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _thirtyFirstGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _thirtySecondGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _thirtyThirdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _thirtyFourthGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _thirtyFifthGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' In a banded view the columns sit under a GridBand header, so each banded column must belong
    ''' to a band such as _gridBand to be shown.
    ''' </summary>
    Private _bandedGridView As DevExpress.XtraGrid.Views.BandedGrid.BandedGridView
    Private _gridBand As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Private _firstBandedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _secondBandedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _thirdBandedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _fourthBandedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _fifthBandedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _sixthBandedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _seventhBandedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _eighthBandedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _ninthBandedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    ''' <summary>
    ''' The card layout view pairs each LayoutViewColumn with a LayoutViewField that places it on
    ''' the card, so adding or removing a column here means handling its matching field too.
    ''' </summary>
    Private _layoutView As DevExpress.XtraGrid.Views.Layout.LayoutView
    Private _firstLayoutColumn As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _firstLayoutField As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _secondLayoutColumn As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _secondLayoutField As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _thirdLayoutColumn As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _thirdLayoutField As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _fourthLayoutColumn As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _fourthLayoutField As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _fifthLayoutColumn As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _fifthLayoutField As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _sixthLayoutColumn As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _sixthLayoutField As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _seventhLayoutColumn As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _seventhLayoutField As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _eighthLayoutColumn As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _eighthLayoutField As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _ninthLayoutColumn As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _ninthLayoutField As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _layoutViewCard As DevExpress.XtraGrid.Views.Layout.LayoutViewCard
    ''' <summary>
    ''' The advanced banded view has its own band and column set, separate from those of
    ''' _bandedGridView, so changes to one view's columns do not carry over to the other.
    ''' </summary>
    Private _advBandedGridView As DevExpress.XtraGrid.Views.BandedGrid.AdvBandedGridView
    Private _secondGridBand As DevExpress.XtraGrid.Views.BandedGrid.GridBand
    Private _eleventhBandedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _twelfthBandedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _thirteenthBandedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _fourteenthBandedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _fifteenthBandedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _sixteenthBandedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _seventeenthBandedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _eighteenthBandedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _nineteenthBandedColumn As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn
    Private _fourthGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Private _thirtySixthGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _thirtySeventhGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _thirtyEighthGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _thirtyNinthGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _fortiethGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _fortyFirstGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _fortySecondGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _fortyThirdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _fortyFourthGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' Three check-edit repositories are declared, so a column set to use one of them does not
    ''' change the editor used by columns set to the others.
    ''' </summary>
    Private _secondCheckEditRepository As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _twentyFirstBarButton As DevExpress.XtraBars.BarButtonItem
    Private _imageComboBoxRepository As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Private _thirdImageCollection As DevExpress.Utils.ImageCollection
    Private _fortyFifthGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _fortySixthGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _thirdCheckEditRepository As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _splashScreenManager As DevExpress.XtraSplashScreen.SplashScreenManager
    Private _twentySecondBarButton As DevExpress.XtraBars.BarButtonItem
    Private _fortySeventhGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _tenthLayoutColumn As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Private _tenthLayoutField As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Private _fortyEighthGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _checkMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection

#Region " Componentes adicionales "

    ' Usuarios (usuario conectado)
    Private mobjUsersManager As LORVAVEX.EVRERA.Classes.CLS_PERMISOS

    ''' <summary>
    ''' Like the control fields, these three business-layer objects have no initializer and stay
    ''' Nothing until assigned, so calls on them need that assignment first.
    ''' </summary>
    Private _invoiceExporter As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CLS_Invoices
    Private mobjeGeneralConfig As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo
    Private mobjImportCFD As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_ImportCFDBAL

    ''' <summary>
    ''' Both flags start False, the same as the Boolean default; the explicit initializer makes the
    ''' starting state visible.
    ''' </summary>
    Private _isReady As Boolean = False
    Private _isBusy As Boolean = False
    ''' <summary>
    ''' _dataTable is created at construction and starts empty, with no columns or rows, so it is
    ''' never Nothing at first, while _secondDataTable below starts as Nothing and needs a check
    ''' before use.
    ''' </summary>
    Private _dataTable As New DataTable
    Private _secondDataTable As DataTable

#End Region

#Region " Variables (propiedades) "
    ''' <summary>
    ''' Unlike the designer fields, this button is created as part of construction, so the reference
    ''' is never Nothing even before any setup code assigns its properties.
    ''' </summary>
    Private _twentyThirdBarButton As New DevExpress.XtraBars.BarButtonItem

    ''' <summary>
    ''' _statusText starts as Nothing while _filterText starts as String.Empty, so string members
    ''' can be called on _filterText straight away but not on _statusText.
    ''' </summary>
    Private _statusText As String
    ''' <summary>
    ''' Both counters start at zero, so code reading them before any assignment sees 0, not an unset
    ''' value.
    ''' </summary>
    Private _pendingCount As Integer = 0
    Private _guardataProjectId As Integer = 0
    ''' <summary>
    ''' The dirty flag starts False, so a freshly built form begins with no pending changes
    ''' recorded.
    ''' </summary>
    Private _isDirty As Boolean = False
    Private _filterText As String = String.Empty
    ''' <summary>
    ''' The builder starts as Nothing, so it must be created with New before any Append call, or
    ''' that call throws a NullReferenceException.
    ''' </summary>
    Private _logBuilder As System.Text.StringBuilder = Nothing

#End Region

End Class
