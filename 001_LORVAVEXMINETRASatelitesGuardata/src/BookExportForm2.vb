' Holds the state of a ribbon form built on eBookGeneralRibbonForm. Its fields are the form's
' controls: ribbon buttons, a grid with typed columns and in-place editors, date-range and filter
' editors, a timer, a tray icon and two background workers. Alongside them sit data fields for
' configuration, several book datasets, a Comprobante, batch lists and counters. The constructor
' only calls InitializeComponent, so the control fields stay Nothing until that call, while the
' data fields either get their initializer values or keep VB defaults.
Imports System.Xml.Serialization
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraBars
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_3
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.ControllerData
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation.Reportes
Imports LORVAVEX.MINETRA.CoreFoundation.Core2
Imports LORVAVEX.Satelites.Guardata.CFDv3_3

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class BookExportForm2
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Container for the form's non-visual components; it has no initializer, so it is Nothing
    ''' until assigned.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer
    Private _ribbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Private _ribbonPageGroupFile As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _ribbonPageGroupTools As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    ''' <summary>
    ''' The ribbon button fields are Nothing until InitializeComponent creates them.
    ''' </summary>
    Private _newBookButton As DevExpress.XtraBars.BarButtonItem
    Private _saveButton As DevExpress.XtraBars.BarButtonItem
    Private _printButton As DevExpress.XtraBars.BarButtonItem
    Private _imageCollection As DevExpress.Utils.ImageCollection
    Private _layoutControl As DevExpress.XtraLayout.LayoutControl
    Private _gridControl As DevExpress.XtraGrid.GridControl
    Private _gridView As DevExpress.XtraGrid.Views.Grid.GridView
    Private _gridColumnSelect As DevExpress.XtraGrid.Columns.GridColumn
    Private _gridColumnActive As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' DevExpress repository items are in-place editors attached to grid columns, and one item can
    ''' serve several columns.
    ''' </summary>
    Private _repositoryCheckActive As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _gridColumnNotes As DevExpress.XtraGrid.Columns.GridColumn
    Private _repositoryMemoNotes As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
    Private _gridColumnDate As DevExpress.XtraGrid.Columns.GridColumn
    Private _gridColumnTitle As DevExpress.XtraGrid.Columns.GridColumn
    Private _gridColumnAmount As DevExpress.XtraGrid.Columns.GridColumn
    Private _gridColumnTax As DevExpress.XtraGrid.Columns.GridColumn
    Private _resultColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _gridColumnStatus As DevExpress.XtraGrid.Columns.GridColumn
    Private _gridColumnCode As DevExpress.XtraGrid.Columns.GridColumn
    Private _gridColumnName As DevExpress.XtraGrid.Columns.GridColumn
    Private _gridColumnLink As DevExpress.XtraGrid.Columns.GridColumn
    Private _repositoryHyperLink As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    ''' <summary>
    ''' Seven separate check-edit repository items, so each can be configured independently.
    ''' </summary>
    Private _repositoryCheckPaid As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _repositoryCheckCancelled As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _repositoryCheckSent As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _repositoryCheckExported As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _repositoryCheckVerified As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _repositoryCheckArchived As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _repositoryCheckSelected As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _layoutGroupMain As DevExpress.XtraLayout.LayoutControlGroup
    Private _layoutItemGrid As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' Folder picker; a folder is chosen only if the user accepts the dialog.
    ''' </summary>
    Private _folderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Private _gridColumnCategory As DevExpress.XtraGrid.Columns.GridColumn
    Private _repositoryTextEdit As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Private _layoutItemDateFrom As DevExpress.XtraLayout.LayoutControlItem
    Private _dateEditFrom As DevExpress.XtraEditors.DateEdit
    Private _dateEditTo As DevExpress.XtraEditors.DateEdit
    Private _layoutItemDateTo As DevExpress.XtraLayout.LayoutControlItem
    Private _gridColumnOrder As DevExpress.XtraGrid.Columns.GridColumn
    Private _groupControlFilters As DevExpress.XtraEditors.GroupControl
    Private _layoutItemFilters As DevExpress.XtraLayout.LayoutControlItem
    Private _checkEditAll As DevExpress.XtraEditors.CheckEdit
    Private _emptySpaceItemLeft As DevExpress.XtraLayout.EmptySpaceItem
    Private _emptySpaceItemRight As DevExpress.XtraLayout.EmptySpaceItem
    Private _layoutItemButtons As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' The splash screen manager shows a wait or splash form over this form.
    ''' </summary>
    Private _splashScreenManager As DevExpress.XtraSplashScreen.SplashScreenManager
    Private _textEditSearch As DevExpress.XtraEditors.TextEdit
    Private _layoutItemSearch As DevExpress.XtraLayout.LayoutControlItem
    Private _lookUpEditCompany As DevExpress.XtraEditors.LookUpEdit
    Private _layoutItemCompany As DevExpress.XtraLayout.LayoutControlItem
    Private _checkEditIssued As DevExpress.XtraEditors.CheckEdit
    Private _checkEditReceived As DevExpress.XtraEditors.CheckEdit
    Private _checkEditPending As DevExpress.XtraEditors.CheckEdit
    Private _checkEditCanceled As DevExpress.XtraEditors.CheckEdit
    Private _checkEditDraft As DevExpress.XtraEditors.CheckEdit
    Private _checkEditRetained As DevExpress.XtraEditors.CheckEdit
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handler can touch controls
    ''' directly.
    ''' </summary>
    Private _refreshTimer As System.Windows.Forms.Timer
    Private _ribbonPageGroupSync As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _syncButton As DevExpress.XtraBars.BarButtonItem
    Private _exitButton As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' Tray icon for the notification area.
    ''' </summary>
    Private _trayIcon As System.Windows.Forms.NotifyIcon
    Private _helpButton As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' BackgroundWorker runs DoWork on a pool thread, where controls must not be touched;
    ''' ProgressChanged and RunWorkerCompleted come back on the thread that started it when that
    ''' thread is the UI thread.
    ''' </summary>
    Private _exportWorker As System.ComponentModel.BackgroundWorker
    Private _importWorker As System.ComponentModel.BackgroundWorker
    Private _gridColumnExtra As DevExpress.XtraGrid.Columns.GridColumn

    ''' <summary>
    ''' Explicitly Nothing at construction, so any reader must handle the case where it has not been
    ''' filled yet.
    ''' </summary>
    Private _dataTable As System.Data.DataTable = Nothing
    Private _generalConfigBal As LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_GeneralConfigBAL
    Private _generalConfig As LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_GeneralConfigInfo
    ''' <summary>
    ''' Six book datasets of the same type, and none has an initializer, so each is Nothing until it
    ''' is assigned.
    ''' </summary>
    Private _invoiceBookDataset As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
    Private _paymentBookDataset As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
    Private _creditBookDataset As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
    Private _expenseBookDataset As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
    Private _ledgerBookDataset As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
    Private _archiveBookDataset As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
    Private _companyInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
    ''' <summary>
    ''' This is the only data field built with New at construction, so it is never Nothing when the
    ''' constructor body runs.
    ''' </summary>
    Private _comprobante As LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_3.Comprobante = New LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_3.Comprobante()
    Private _foreignTradeInfos As List(Of LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos.CLS_ComercioExteriorInfo)
    Private _documentTypeBal As LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gTipoDocumentoBAL
    ''' <summary>
    ''' This dataset is separate from the six named ones above and starts as Nothing.
    ''' </summary>
    Private _bookDataset As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = Nothing
    Private _configWsLogic As LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gConfiguracionWS_BAL
    ''' <summary>
    ''' Starts False, and nothing in this class sets it.
    ''' </summary>
    Private _cancelRequested As Boolean = False
    ''' <summary>
    ''' These string fields take their initial values from StringLookup.a, which runs once per
    ''' instance before InitializeComponent.
    ''' </summary>
    Private _logDirectory As String = StringLookup.a(1663678314)
    Private _logPrefix As String = StringLookup.a(1663678311)
    ''' <summary>
    ''' This list and the next two have no initializer, so each is Nothing until it is assigned.
    ''' </summary>
    Private _dateList As List(Of DateTime)
    Private _batches As List(Of SatelliteDataHolder)
    ''' <summary>
    ''' Holds holders grouped into lists. For example, a group of 3 and a group of 2 give Count 2
    ''' and 5 holders in all.
    ''' </summary>
    Private _bookRecordGroups As List(Of List(Of SatelliteDataHolder))
    ''' <summary>
    ''' Integer counter starting at 0, with a maximum of 2,147,483,647.
    ''' </summary>
    Private _requestCount As Integer = 0
    Private _exportFileName As String = StringLookup.a(1663647745)
    ''' <summary>
    ''' Unlike _exportFileName, this field has no initializer and starts as Nothing.
    ''' </summary>
    Private _importFileName As String
    ''' <summary>
    ''' VB defaults this to False.
    ''' </summary>
    Private _isDirty As Boolean

    ''' <summary>
    ''' The base constructor and every field initializer have already run by this point;
    ''' InitializeComponent then creates and wires the controls that the control fields refer to.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
