' Declares the fields and constructor of a ribbon form built on eBookGeneralRibbonForm. It lists
' records in a DevExpress grid that uses check-box, memo, hyperlink and text cell editors. Its
' inputs are a company lookup, three button edits with a folder browser dialog, a start and end
' date pair, and a group of include-option check boxes. The same partial class holds the form's
' working state: a DataTable, general configuration objects, six CLS_BookDataset fields, company
' data, a Comprobante instance, foreign trade entries, server and binding configuration, and
' status flags. The constructor only runs InitializeComponent.
Option Explicit On
Option Strict On

'Libreria generales
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_3
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class InvoiceImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The ribbon page and its two page groups are the containers for the BarButtonItem fields that
    ''' follow.
    ''' </summary>
    Private _ribbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Private _mainPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _actionButton As DevExpress.XtraBars.BarButtonItem
    Private _secondaryPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _secondaryButton As DevExpress.XtraBars.BarButtonItem
    Private PrintButton As DevExpress.XtraBars.BarButtonItem
    Private ExportButton As DevExpress.XtraBars.BarButtonItem
    Private _iconImages As DevExpress.Utils.ImageCollection
    Private RefreshButton As DevExpress.XtraBars.BarButtonItem
    Private _mainLayout As DevExpress.XtraLayout.LayoutControl
    Private _dataGrid As DevExpress.XtraGrid.GridControl
    Private _gridView As DevExpress.XtraGrid.Views.Grid.GridView
    Private _selectColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _numberColumn As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' RepositoryItem fields are DevExpress in-place editor definitions; a column shows and edits
    ''' its cells with the repository item it is assigned, and one item can serve several columns.
    ''' </summary>
    Private _checkRepository As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _noteColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _memoRepository As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
    Private _dateColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _titleColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private ResultColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _publisherColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _isbnColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _pageCountColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _statusColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _priceColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _linkColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _linkRepository As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    Private _activeRepository As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _selectedRepository As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _printRepository As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _exportRepository As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _favoriteRepository As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _archivedRepository As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _visibleRepository As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    ''' <summary>
    ''' _rootGroup is the top layout group of a LayoutControl. Each LayoutControlItem below hosts
    ''' one control, such as the button edits or the company lookup, and places it in the layout.
    ''' </summary>
    Private _rootGroup As DevExpress.XtraLayout.LayoutControlGroup
    Private _folderItem As DevExpress.XtraLayout.LayoutControlItem
    Private _outputEdit As DevExpress.XtraEditors.ButtonEdit
    Private _outputItem As DevExpress.XtraLayout.LayoutControlItem
    Private _searchItem As DevExpress.XtraLayout.LayoutControlItem
    Private _filterItem As DevExpress.XtraLayout.LayoutControlItem
    Private _exportFolderEdit As DevExpress.XtraEditors.ButtonEdit
    ''' <summary>
    ''' A FolderBrowserDialog returns the chosen path in SelectedPath only when ShowDialog reports
    ''' OK, so any path should be read only after that result.
    ''' </summary>
    Private _folderDialog As System.Windows.Forms.FolderBrowserDialog
    Private _keyColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _textRepository As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Private _companyLookup As DevExpress.XtraEditors.LookUpEdit
    Private _companyItem As DevExpress.XtraLayout.LayoutControlItem
    Private _periodItem As DevExpress.XtraLayout.LayoutControlItem
    Private _yearItem As DevExpress.XtraLayout.LayoutControlItem
    Private _sourceEdit As DevExpress.XtraEditors.ButtonEdit
    Private _targetEdit As DevExpress.XtraEditors.ButtonEdit
    Private _targetItem As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' _startDate and _endDate are separate editors, so nothing in these declarations keeps the
    ''' start date at or before the end date.
    ''' </summary>
    Private _startDate As DevExpress.XtraEditors.DateEdit
    Private _endDate As DevExpress.XtraEditors.DateEdit
    Private _endDateItem As DevExpress.XtraLayout.LayoutControlItem
    Private _lastModifiedColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _optionsGroup As DevExpress.XtraEditors.GroupControl
    Private _includeDraftsCheck As DevExpress.XtraEditors.CheckEdit
    Private _includeCancelledCheck As DevExpress.XtraEditors.CheckEdit
    Private _includeArchivedCheck As DevExpress.XtraEditors.CheckEdit
    Private _includeHiddenCheck As DevExpress.XtraEditors.CheckEdit
    Private _includeLockedCheck As DevExpress.XtraEditors.CheckEdit
    Private _includeFavoritesCheck As DevExpress.XtraEditors.CheckEdit
    Private _optionsItem As DevExpress.XtraLayout.LayoutControlItem
    Private _includeSystemCheck As DevExpress.XtraEditors.CheckEdit
    ''' <summary>
    ''' EmptySpaceItem entries hold no control; they only take up room in the layout.
    ''' </summary>
    Private _spaceTop As DevExpress.XtraLayout.EmptySpaceItem
    Private _spaceMiddle As DevExpress.XtraLayout.EmptySpaceItem
    Private _layoutItem As DevExpress.XtraLayout.LayoutControlItem
    Private _spaceBottom As DevExpress.XtraLayout.EmptySpaceItem
    ''' <summary>
    ''' A SplashScreenManager shows and closes a splash or wait form around work that takes time.
    ''' </summary>
    Private _splashManager As DevExpress.XtraSplashScreen.SplashScreenManager

#Region "Preparando Datos"
    ''' <summary>
    ''' At class level Dim declares a Private field, here and in every Dim field below. The table
    ''' starts as Nothing, so code that reads it before it is filled must check for Nothing.
    ''' </summary>
    Dim _bookTable As DataTable = Nothing
#End Region

#Region "Variables de Entidad"
    Dim _configBal As CLS_GeneralConfigBAL
    Dim _configInfo As CLS_GeneralConfigInfo

    ''' <summary>
    ''' All six dataset fields start as Nothing and stay so until they are assigned.
    ''' </summary>
    Dim _booksDataset As CLS_BookDataset
    Dim _authorsDataset As CLS_BookDataset
    Dim _publishersDataset As CLS_BookDataset
    Dim _linksDataset As CLS_BookDataset
    Dim _statusDataset As CLS_BookDataset
    Dim _periodsDataset As CLS_BookDataset
#End Region

    Dim _companyInfo As CLS_CompaniaInfo
    ''' <summary>
    ''' _invoice is the only field below that is created with the form, so it is never Nothing when
    ''' the constructor finishes.
    ''' </summary>
    Dim _invoice As New Comprobante()
    ''' <summary>
    ''' The list starts as Nothing; calling Add on it before a List is assigned throws
    ''' NullReferenceException.
    ''' </summary>
    Dim ForeignTradeInfos As List(Of CLS_ComercioExteriorInfo)
    Dim _currentFilter As String
    Dim _serverConfig As CLS_ExternalTable_InfoServerConfig
    Dim _bindingFields As CLS_ExternalTable_InfoBindingFields
    ''' <summary>
    ''' _isLoaded and _addendaEnabled are set to False explicitly. _isBusy and _isFiltered get False
    ''' by default, _pageIndex gets 0, and the String fields get Nothing.
    ''' </summary>
    Dim _isLoaded As Boolean = False
    ''' <summary>
    ''' BookRecord is a type nested inside ConfigurationForm; this list also stays Nothing until it
    ''' is assigned.
    ''' </summary>
    Dim _projectEntries As List(Of ConfigurationForm.BookRecord)
    Dim _addendaEnabled As Boolean = False
    Dim _currentPath As String
    Dim _isBusy As Boolean
    Dim _pageIndex As Integer
    Dim _lastError As String
    Dim _isFiltered As Boolean

    ''' <summary>
    ''' InitializeComponent is the only call, so the fields above keep their initial values when
    ''' construction ends.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
