' Declares the controls and working state of a ribbon form that lists records in a DevExpress
' grid, with year and period filters, ribbon command buttons, and lookup, check and memo editors
' for grid cells. The class is partial and marked designer-generated, and its constructor does
' nothing but call InitializeComponent. Construction order matters: every field initializer below
' runs before that call, so the configuration read and the two empty tables exist before any
' control is created. Option Strict On forbids late binding, so members typed Object must be cast
' before their members are used.
Option Explicit On
Option Strict On
Imports System
Imports System.Configuration
Imports System.Collections.Generic
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Data
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.EVRERA.Classes
Imports System.ComponentModel
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.EVRERA.WinPresentation
Imports LORVAVEX.EVRERA.BLL
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class InvoiceListForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The fields from here through _columnTotal hold the form's controls: the ribbon page, groups
    ''' and buttons; the split container with labels, the year spin and the period combo; and the
    ''' grid with its view, columns and repository editors. Each stays Nothing until it is assigned.
    ''' </summary>
    Private _ribbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Private _ribbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _splitContainer As DevExpress.XtraEditors.SplitContainerControl
    Private _labelFilter As DevExpress.XtraEditors.LabelControl
    Private _labelCount As DevExpress.XtraEditors.LabelControl
    Private _buttonRefresh As DevExpress.XtraEditors.SimpleButton
    Private _spinYear As DevExpress.XtraEditors.SpinEdit
    Private _comboPeriod As DevExpress.XtraEditors.ComboBoxEdit
    Private _buttonNew As DevExpress.XtraBars.BarButtonItem
    Private _buttonEdit As DevExpress.XtraBars.BarButtonItem
    Private _groupActions As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _gridControl As DevExpress.XtraGrid.GridControl
    Private _gridView As DevExpress.XtraGrid.Views.Grid.GridView
    Private _columnId As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnCode As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnName As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnDate As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnStatus As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnAmount As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnOwner As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnNotes As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnType As DevExpress.XtraGrid.Columns.GridColumn
    Private _lookUpType As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Private _columnLevel As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnParent As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnActive As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnCreated As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnUpdated As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnSource As DevExpress.XtraGrid.Columns.GridColumn
    Private _lookUpCategory As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Private _buttonExport As DevExpress.XtraBars.BarButtonItem
    Private _buttonImport As DevExpress.XtraBars.BarButtonItem
    Private _buttonPrint As DevExpress.XtraBars.BarButtonItem
    Private _images As DevExpress.Utils.ImageCollection
    Private _columnRank As DevExpress.XtraGrid.Columns.GridColumn
    Private _buttonDelete As DevExpress.XtraBars.BarButtonItem
    Private _groupTools As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _buttonSearch As DevExpress.XtraBars.BarButtonItem
    Private _buttonFilter As DevExpress.XtraBars.BarButtonItem
    Private _buttonClear As DevExpress.XtraBars.BarButtonItem
    Private _buttonSave As DevExpress.XtraBars.BarButtonItem
    Private _buttonCancel As DevExpress.XtraBars.BarButtonItem
    Private _buttonReload As DevExpress.XtraBars.BarButtonItem
    Private _columnSelected As DevExpress.XtraGrid.Columns.GridColumn
    Private _checkSelect As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _buttonSelectAll As DevExpress.XtraBars.BarButtonItem
    Private _buttonClearSelection As DevExpress.XtraBars.BarButtonItem
    Private _folderDialog As System.Windows.Forms.FolderBrowserDialog
    Private _buttonExportFolder As DevExpress.XtraBars.BarButtonItem
    Private _dataProvider As DataService
    Private _buttonPrintPreview As DevExpress.XtraBars.BarButtonItem
    Private _columnDetail As DevExpress.XtraGrid.Columns.GridColumn
    Private _memoNotes As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
    Private _columnComment As DevExpress.XtraGrid.Columns.GridColumn
    Private _groupReports As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _buttonReport As DevExpress.XtraBars.BarButtonItem
    Private _checkActive As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _groupView As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _groupSettings As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _buttonHelp As DevExpress.XtraBars.BarButtonItem
    Private _buttonAbout As DevExpress.XtraBars.BarButtonItem
    Private _columnKey As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnValue As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnOrder As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnFlag As DevExpress.XtraGrid.Columns.GridColumn
    Private _checkRequired As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _buttonUndo As DevExpress.XtraBars.BarButtonItem
    Private _buttonRedo As DevExpress.XtraBars.BarButtonItem
    Private _groupHistory As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _buttonLock As DevExpress.XtraBars.BarButtonItem
    Private _categoryAdmin As DevExpress.XtraBars.Ribbon.RibbonPageCategory
    Private _buttonUnlock As DevExpress.XtraBars.BarButtonItem
    Private _buttonShare As DevExpress.XtraBars.BarButtonItem
    Private _assignItem As DevExpress.XtraBars.BarButtonItem
    Private _columnFrom As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnTo As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnSubject As DevExpress.XtraGrid.Columns.GridColumn
    Private _labelMessage As DevExpress.XtraEditors.LabelControl
    Private _columnPriority As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnRegion As DevExpress.XtraGrid.Columns.GridColumn
    Private _columnZone As DevExpress.XtraGrid.Columns.GridColumn
    Private _buttonArchive As DevExpress.XtraBars.BarButtonItem
    Private _columnTag As DevExpress.XtraGrid.Columns.GridColumn
    Private _buttonRestore As DevExpress.XtraBars.BarButtonItem
    Private _splashManager As DevExpress.XtraSplashScreen.SplashScreenManager
    Private _columnTotal As DevExpress.XtraGrid.Columns.GridColumn

    ''' <summary>
    ''' This group holds working state rather than designer controls. _maestraInfos, _maestraBal,
    ''' _checkMarks and _permissions start as Nothing, so any code that reads them must assign them
    ''' first.
    ''' </summary>
    Private _maestraInfos As List(Of CLS_gMaestraInfo)
    Private _maestraBal As CLS_gMaestraBAL
    Private _checkMarks As GridCheckMarksSelection
    ''' <summary>
    ''' By language defaults _isReady and _isDirty start False, _selectedIndex starts at 0 and
    ''' _filterText starts as Nothing.
    ''' </summary>
    Private _isReady As Boolean
    ''' <summary>
    ''' Both tables are created empty when the form is constructed but are typed Object. With Option
    ''' Strict On, each use needs an explicit cast, such as DirectCast(_detailsTable,
    ''' System.Data.DataTable), before rows or columns can be reached.
    ''' </summary>
    Dim _columnSource2 As Object = New System.Data.DataTable()
    Dim _detailsTable As Object = New System.Data.DataTable()
    Dim _permissions As CLS_PERMISOS
    ''' <summary>
    ''' Starts as an empty list rather than Nothing, so it can be added to or iterated right after
    ''' construction without a null check.
    ''' </summary>
    Dim _boundFieldNames As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Read once per form instance from the PREFIJOSUCURSAL app setting and trimmed, so a value of
    ''' "  ABC " is stored as "ABC". If the key is absent, AppSettings returns Nothing and Trim
    ''' throws NullReferenceException, which aborts construction of the form. The key is therefore a
    ''' precondition for opening this form.
    ''' </summary>
    Dim _currentLayoutName As String = ConfigurationManager.AppSettings("PREFIJOSUCURSAL").Trim()
    Private _selectedIndex As Integer
    Private _filterText As String
    Private _isDirty As Boolean

    ''' <summary>
    ''' Runs only after all the field initializers above, so a failure in the configuration read
    ''' surfaces before InitializeComponent is ever reached. Any code added here that touches
    ''' controls belongs after the InitializeComponent call, because the control fields are Nothing
    ''' until it runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
