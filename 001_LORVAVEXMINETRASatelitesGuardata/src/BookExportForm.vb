' Declares the state of a designer-generated ribbon form that lists book records in a grid and
' offers source and target folder pickers, a company lookup, a date range, start and end filter
' boxes, a search box and check boxes for export options. Ribbon buttons for save, export,
' refresh, print and close sit in file and view groups on one ribbon page. Beside the controls,
' the form keeps a data table, general configuration objects, six book dataset references, company
' information and a list of foreign trade complements. The constructor does nothing but call
' InitializeComponent, so each member field starts at its declared value.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Presentation
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class BookExportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Components/IDesigner"

    ''' <summary>
    ''' Holds the component container for the form's non-visual components; it is Nothing until
    ''' something assigns it.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The ribbon controls are split into a file group and a view group on a single page; each
    ''' BarButtonItem is one ribbon command.
    ''' </summary>
    Private _mainRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Private _ribbonPageGroupFile As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _barButtonItemSave As DevExpress.XtraBars.BarButtonItem
    Private _ribbonPageGroupView As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _barButtonItemExport As DevExpress.XtraBars.BarButtonItem
    Private _barButtonItemRefresh As DevExpress.XtraBars.BarButtonItem
    Private _barButtonItemClose As DevExpress.XtraBars.BarButtonItem
    Private _imageCollection As DevExpress.Utils.ImageCollection
    Private _barButtonItemPrint As DevExpress.XtraBars.BarButtonItem

    ''' <summary>
    ''' DevExpress LayoutControl places each hosted control through a LayoutControlItem inside the
    ''' root group, while EmptySpaceItems fill the gaps between items.
    ''' </summary>
    Private _layoutControl As DevExpress.XtraLayout.LayoutControl
    Private _gridControl As DevExpress.XtraGrid.GridControl
    Private _gridView As DevExpress.XtraGrid.Views.Grid.GridView
    Private _gridColumnTitle As DevExpress.XtraGrid.Columns.GridColumn
    Private _gridColumnSelected As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' Repository items are editor templates that grid columns use for in-place editing; one item
    ''' can serve several columns, so a template's settings apply wherever it is assigned.
    ''' </summary>
    Private _repositoryCheckEditSelected As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _gridColumnNotes As DevExpress.XtraGrid.Columns.GridColumn
    Private _repositoryMemoEditNotes As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
    Private _gridColumnAuthor As DevExpress.XtraGrid.Columns.GridColumn
    Private _gridColumnPublisher As DevExpress.XtraGrid.Columns.GridColumn
    Private _gridColumnIsbn As DevExpress.XtraGrid.Columns.GridColumn
    Private _gridColumnDate As DevExpress.XtraGrid.Columns.GridColumn
    Private _gridColumnPages As DevExpress.XtraGrid.Columns.GridColumn
    Private _gridColumnCategory As DevExpress.XtraGrid.Columns.GridColumn
    Private _gridColumnSize As DevExpress.XtraGrid.Columns.GridColumn
    Private _gridColumnPath As DevExpress.XtraGrid.Columns.GridColumn
    Private _gridColumnLink As DevExpress.XtraGrid.Columns.GridColumn
    Private _repositoryHyperLinkEditLink As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    ''' <summary>
    ''' Seven separate check edit templates are declared here, alongside the one for the selection
    ''' column.
    ''' </summary>
    Private _repositoryCheckEditActive As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _repositoryCheckEditArchived As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _repositoryCheckEditFavorite As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _repositoryCheckEditExported As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _repositoryCheckEditReviewed As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _repositoryCheckEditLocked As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _repositoryCheckEditHidden As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _layoutControlGroupRoot As DevExpress.XtraLayout.LayoutControlGroup
    Private _layoutControlItemGrid As DevExpress.XtraLayout.LayoutControlItem
    Private _buttonEditSourceFolder As DevExpress.XtraEditors.ButtonEdit
    Private _buttonEditTargetFolder As DevExpress.XtraEditors.ButtonEdit
    Private _layoutControlItemSource As DevExpress.XtraLayout.LayoutControlItem
    Private _layoutControlItemTarget As DevExpress.XtraLayout.LayoutControlItem
    Private _layoutControlItemFolder As DevExpress.XtraLayout.LayoutControlItem
    Private _buttonEditSearch As DevExpress.XtraEditors.ButtonEdit
    ''' <summary>
    ''' A single dialog field is declared even though there are two folder editors, one for the
    ''' source and one for the target.
    ''' </summary>
    Private _folderBrowserDialog As FolderBrowserDialog
    Private _gridColumnCountry As DevExpress.XtraGrid.Columns.GridColumn
    Private _repositoryTextEdit As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Private _lookUpEditCompany As DevExpress.XtraEditors.LookUpEdit
    Private _layoutControlItemCompany As DevExpress.XtraLayout.LayoutControlItem
    Private _layoutControlItemCountry As DevExpress.XtraLayout.LayoutControlItem
    Private _layoutControlItemLookup As DevExpress.XtraLayout.LayoutControlItem
    Private _buttonEditStartFilter As DevExpress.XtraEditors.ButtonEdit
    Private _buttonEditEndFilter As DevExpress.XtraEditors.ButtonEdit
    Private _layoutControlItemFilter As DevExpress.XtraLayout.LayoutControlItem
    Private _dateEditFrom As DevExpress.XtraEditors.DateEdit
    Private _dateEditTo As DevExpress.XtraEditors.DateEdit
    Private _layoutControlItemDates As DevExpress.XtraLayout.LayoutControlItem
    Private _gridColumnLanguage As DevExpress.XtraGrid.Columns.GridColumn
    Private _groupControlOptions As DevExpress.XtraEditors.GroupControl
    Private _checkEditIncludeImages As DevExpress.XtraEditors.CheckEdit
    Private _checkEditIncludeNotes As DevExpress.XtraEditors.CheckEdit
    Private _checkEditIncludeIndex As DevExpress.XtraEditors.CheckEdit
    Private _checkEditIncludeCovers As DevExpress.XtraEditors.CheckEdit
    Private _checkEditIncludeMetadata As DevExpress.XtraEditors.CheckEdit
    Private _checkEditIncludeHistory As DevExpress.XtraEditors.CheckEdit
    Private _layoutControlItemOptions As DevExpress.XtraLayout.LayoutControlItem
    Private _checkEditIncludeSubfolders As DevExpress.XtraEditors.CheckEdit
    Private _emptySpaceItemLeft As DevExpress.XtraLayout.EmptySpaceItem
    Private _emptySpaceItemRight As DevExpress.XtraLayout.EmptySpaceItem
    Private _layoutControlItemButtons As DevExpress.XtraLayout.LayoutControlItem
    Private _emptySpaceItemBottom As DevExpress.XtraLayout.EmptySpaceItem
    ''' <summary>
    ''' The SplashScreenManager from DevExpress shows and hides splash or wait forms for the form it
    ''' is attached to.
    ''' </summary>
    Private _splashScreenManager As DevExpress.XtraSplashScreen.SplashScreenManager
#End Region

#Region "Members"

    ''' <summary>
    ''' The book table starts as Nothing, so any code that reads it before a table is assigned must
    ''' handle Nothing.
    ''' </summary>
    Private _booksTable As DataTable = Nothing
    ''' <summary>
    ''' The business layer object and the general configuration info it works with have no
    ''' initializer and are Nothing after construction.
    ''' </summary>
    Private _configBal As CLS_GeneralConfigBAL
    Private _generalConfig As CLS_GeneralConfigInfo
    ''' <summary>
    ''' These six dataset fields share the CLS_BookDataset type but are independent references;
    ''' after construction each one is Nothing.
    ''' </summary>
    Private _bookDatasetBooks As CLS_BookDataset
    Private _bookDatasetAuthors As CLS_BookDataset
    Private _bookDatasetPublishers As CLS_BookDataset
    Private _bookDatasetCategories As CLS_BookDataset
    Private _bookDatasetLanguages As CLS_BookDataset
    Private _bookDatasetLinks As CLS_BookDataset
    ''' <summary>
    ''' The company info, like the trade complement list below, is Nothing until assigned. Code that
    ''' walks the list must handle Nothing as well as an empty list.
    ''' </summary>
    Private _companyInfo As CLS_CompaniaInfo
    Private _complementoComercioExteriorList As List(Of CLS_ComercioExteriorInfo)
    ''' <summary>
    ''' Set explicitly to False. As a Boolean it cannot be Nothing, so it only ever holds True or
    ''' False.
    ''' </summary>
    Private _isInitialized As Boolean = False
    ''' <summary>
    ''' The pending filter text is Nothing after construction, not an empty string, and a plain
    ''' equality check against an empty string treats the two differently.
    ''' </summary>
    Private _pendingFilter As String
#End Region

    ''' <summary>
    ''' The constructor takes no arguments and only calls InitializeComponent, so all of the member
    ''' state above keeps its initial values when construction ends.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
