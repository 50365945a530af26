' Holds the state behind a Windows Forms ribbon window built around a data grid, with folder,
' path, search and date-range editors, option check boxes and summary labels laid out beside it.
' The fields fall into two sets: control references and working state. The working state covers a
' result table, book datasets, company and configuration objects, two connection strings, a file
' list and files grouped under string keys, start and end times, a retry counter and a busy flag.
' The constructor calls SetMode and SetReadOnly before InitializeComponent. Only
' CompanyListProvider has a non-default starting value, and every other field holds its type's
' default until assigned.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Multiempresa
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.Controls

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class AutoImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Control references for the ribbon, grid, layout and editors. None has an initializer, so
    ''' each is Nothing until assigned, which in the constructor does not happen before
    ''' InitializeComponent is called.
    ''' </summary>
    Private _ribbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Private _ribbonGroupActions As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _actionButton As DevExpress.XtraBars.BarButtonItem
    Private _ribbonGroupView As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _viewButton As DevExpress.XtraBars.BarButtonItem
    Private _exportButton As DevExpress.XtraBars.BarButtonItem
    Private _refreshButton As DevExpress.XtraBars.BarButtonItem
    Private _imageCollection As DevExpress.Utils.ImageCollection
    Private _cancelButton As DevExpress.XtraBars.BarButtonItem
    Private _mainLayout As DevExpress.XtraLayout.LayoutControl
    Private _dataGrid As DevExpress.XtraGrid.GridControl
    Private _dataGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Private _columnSelected As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnEnabled As DevExpress.XtraGrid.Columns.GridColumn
    Private _enabledCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _columnNotes As DevExpress.XtraGrid.Columns.GridColumn
    Private _notesMemoEdit As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
    Private _columnCode As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnName As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnDate As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnAmount As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnStatus As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnOwner As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnCategory As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnDescription As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnLink As DevExpress.XtraGrid.Columns.GridColumn
    Private _linkEdit As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    Private _checkEditOne As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _checkEditTwo As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _checkEditThree As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _checkEditFour As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _checkEditFive As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _checkEditSix As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _checkEditSeven As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _filterGroup As DevExpress.XtraLayout.LayoutControlGroup
    Private _folderButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Private _pathButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Private _folderItem As DevExpress.XtraLayout.LayoutControlItem
    Private _pathItem As DevExpress.XtraLayout.LayoutControlItem
    Private _browseItem As DevExpress.XtraLayout.LayoutControlItem
    Private _searchButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Private _folderDialog As System.Windows.Forms.FolderBrowserDialog
    Private _columnPath As DevExpress.XtraGrid.Columns.GridColumn
    Private _textEditRepository As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Private _textItem As DevExpress.XtraLayout.LayoutControlItem
    Private _textBoxItem As DevExpress.XtraLayout.LayoutControlItem
    Private _startButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Private _endButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Private _rangeItem As DevExpress.XtraLayout.LayoutControlItem
    Private _startDateEdit As DevExpress.XtraEditors.DateEdit
    Private _endDateEdit As DevExpress.XtraEditors.DateEdit
    Private _dateRangeItem As DevExpress.XtraLayout.LayoutControlItem
    Private _columnDateRange As DevExpress.XtraGrid.Columns.GridColumn
    Private _optionsGroup As DevExpress.XtraEditors.GroupControl
    Private _optionCheckOne As DevExpress.XtraEditors.CheckEdit
    Private _optionCheckTwo As DevExpress.XtraEditors.CheckEdit
    Private _optionCheckThree As DevExpress.XtraEditors.CheckEdit
    Private _optionCheckFour As DevExpress.XtraEditors.CheckEdit
    Private _optionCheckFive As DevExpress.XtraEditors.CheckEdit
    Private _optionCheckSix As DevExpress.XtraEditors.CheckEdit
    Private _optionCheckSeven As DevExpress.XtraEditors.CheckEdit
    Private _spacerItemOne As DevExpress.XtraLayout.EmptySpaceItem
    Private _spacerItemTwo As DevExpress.XtraLayout.EmptySpaceItem
    Private _statusItem As DevExpress.XtraLayout.LayoutControlItem
    Private _splashManager As DevExpress.XtraSplashScreen.SplashScreenManager
    Private _lookupEdit As DevExpress.XtraEditors.LookUpEdit
    Private _lookupItem As DevExpress.XtraLayout.LayoutControlItem
    Private _statusLabel As DevExpress.XtraEditors.LabelControl
    Private _statusLabelItem As DevExpress.XtraLayout.LayoutControlItem
    Private _refreshAllButton As DevExpress.XtraBars.BarButtonItem
    Private _splitContainer As DevExpress.XtraEditors.SplitContainerControl
    Private _leftLayout As DevExpress.XtraLayout.LayoutControl
    Private _leftLayoutGroup As DevExpress.XtraLayout.LayoutControlGroup
    Private _rightLayout As DevExpress.XtraLayout.LayoutControl
    Private _rightLayoutGroup As DevExpress.XtraLayout.LayoutControlGroup
    Private _leftItemOne As DevExpress.XtraLayout.LayoutControlItem
    Private _leftItemTwo As DevExpress.XtraLayout.LayoutControlItem
    Private _leftItemThree As DevExpress.XtraLayout.LayoutControlItem
    Private _detailsGroup As DevExpress.XtraEditors.GroupControl
    Private _detailsLayout As DevExpress.XtraLayout.LayoutControl
    Private _detailsLayoutGroup As DevExpress.XtraLayout.LayoutControlGroup
    Private _summaryGroup As DevExpress.XtraEditors.GroupControl
    Private _summaryLayout As DevExpress.XtraLayout.LayoutControl
    Private _summaryLabelOne As DevExpress.XtraEditors.LabelControl
    Private _summaryLabelTwo As DevExpress.XtraEditors.LabelControl
    Private _summaryLabelThree As DevExpress.XtraEditors.LabelControl
    Private _summaryLabelFour As DevExpress.XtraEditors.LabelControl
    Private _summaryLayoutGroup As DevExpress.XtraLayout.LayoutControlGroup
    Private _summaryItemOne As DevExpress.XtraLayout.LayoutControlItem
    Private _summarySpacer As DevExpress.XtraLayout.EmptySpaceItem
    Private _summaryItemTwo As DevExpress.XtraLayout.LayoutControlItem
    Private _summaryItemThree As DevExpress.XtraLayout.LayoutControlItem
    Private _summaryItemFour As DevExpress.XtraLayout.LayoutControlItem
    Private _summaryItemFive As DevExpress.XtraLayout.LayoutControlItem
    Private _summaryItemSix As DevExpress.XtraLayout.LayoutControlItem

#Region "Declaraciones"

#Region "Listas"

#Region "Datasets"

    ''' <summary>
    ''' Explicitly set to Nothing, the same as the default, so anything reading rows or columns has
    ''' to test for Nothing first.
    ''' </summary>
    Private _resultTable As DataTable = Nothing

#End Region

#End Region

#Region "BusinessLayer"

    Private _generalConfigBal As CLS_GeneralConfigBAL

#End Region

#Region "EntityObjects"

    Private _generalConfig As CLS_GeneralConfigInfo

#End Region

#Region "BusinessLayers"

    ''' <summary>
    ''' These are six references of the same CLS_BookDataset type, each declared without New. All
    ''' are Nothing until assigned, and their separate names do not by themselves make them separate
    ''' instances.
    ''' </summary>
    Private _bookDatasetMain As CLS_BookDataset

    Private _bookDatasetCopy As CLS_BookDataset

    Private _bookDatasetSubset As CLS_BookDataset

    Private _bookDatasetFour As CLS_BookDataset

    Private _bookDatasetFive As CLS_BookDataset

    Private _bookDatasetNotes As CLS_BookDataset

#End Region

#Region "EntityObjects"

    Private _companyInfo As CLS_CompaniaInfo

    ''' <summary>
    ''' This is declared without New, so the list is Nothing rather than empty. Calling Count or Add
    ''' before it is assigned raises a NullReferenceException.
    ''' </summary>
    Private _foreignTradeList As List(Of CLS_ComercioExteriorInfo)

#End Region

#Region "BackgroundCallBack"

    Private _backgroundCallback As CLS_BackgroundCallBack

#End Region

#Region "LoadingSplash"

    Private _loadingSplash As CTRL_LoadingSplash

#End Region

    ''' <summary>
    ''' This is the only field here with a non-default initializer. VB runs field initializers after
    ''' the implicit base constructor call and before the first statement of New, so the value is
    ''' already True when SetMode runs.
    ''' </summary>
    Private CompanyListProvider As Boolean = True

    Private _originalProjectCode As Integer

    ''' <summary>
    ''' These are two separate connection strings, and both are Nothing until assigned. Code that
    ''' uses one cannot assume the other has been set.
    ''' </summary>
    Private _connectionString As String

    Private _connectionString2 As String

#Region "Multiempresa"

    ''' <summary>
    ''' Like the other lists in this class, this is Nothing until assigned, not an empty list.
    ''' </summary>
    Private _companyConfigs As List(Of CLS_gConfigMultiempresa_Info)

    Private _companyLogBal As CLS_BitacoraMultiempresa_BAL

#End Region

#Region "Busquedas"

    ''' <summary>
    ''' This is not created in the constructor, so it is Nothing on a freshly built form.
    ''' </summary>
    Private _fileMover As FileProcessor

#End Region

    ''' <summary>
    ''' The dictionary below groups the same kind of FileInfo lists under string keys. It is Nothing
    ''' until created. Once created, indexing it with a missing key throws KeyNotFoundException
    ''' unless ContainsKey or TryGetValue is checked first.
    ''' </summary>
    Private _fileList As List(Of IO.FileInfo)
    ''' <summary>
    ''' Date is a value type, so both of these start at Date.MinValue rather than Nothing. An unset
    ''' time cannot be told apart from that value, and subtracting two unset times gives a zero
    ''' TimeSpan.
    ''' </summary>
    Private _startTime As Date
    Private _endTime As Date
    Private _filesByGroup As Dictionary(Of String, List(Of IO.FileInfo))
    ''' <summary>
    ''' Each new form starts with this counter at 0 and _isBusy at False. Nothing in the constructor
    ''' changes either one.
    ''' </summary>
    Private _retryCount As Integer
    Private _isBusy As Boolean

#End Region

#Region "Constructores"

    ''' <summary>
    ''' Order matters here. The implicit base constructor and the field initializers run first, then
    ''' SetMode and SetReadOnly, and InitializeComponent runs last.
    ''' </summary>
    Public Sub New()

        ' This call runs before InitializeComponent. If it touches this form's own control fields,
        ' they are still Nothing at this point, so moving it below InitializeComponent changes
        ' what it can see.
        Me.SetMode(0)

        ' This has the same timing as SetMode. The read-only state is set while the control
        ' references declared above are still Nothing, before InitializeComponent runs.
        Me.SetReadOnly(False)

        'Inicializamos la interfaz gráfica
        Me.InitializeComponent()

    End Sub

#End Region

End Class
