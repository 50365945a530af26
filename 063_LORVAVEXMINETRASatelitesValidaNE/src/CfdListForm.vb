''' <summary>
''' Módulo de Reportes
''' </summary>
''' <remarks></remarks>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class CfdListForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' SendButton is one of several ribbon BarButtonItem fields in this form, alongside
    ''' AttachButton, CopyButton, OpenXmlButton, CloseButton, ResetButton, HelpButton,
    ''' SettingsButton, FilterButton, ClearFilterButton, MailButton, ExcelButton, ImportXmlButton
    ''' and ErrorButton.
    ''' </summary>
    Private SendButton As DevExpress.XtraBars.BarButtonItem
    Private SelectedColumn As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' SelectedColumn, SelectionCheckEdit and the other grid and editor fields are declared only
    ''' here, so each one is Nothing until something assigns it.
    ''' </summary>
    Private SelectionCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private IssuerColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private ReceiverColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private ExchangeColumn As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' ListReport, DetailReport, SummaryReport, XmlReport and RetentionReport are five separate
    ''' fields of the same CachedRpt_Fctrk_CFDsListado type, so each holds its own instance.
    ''' RetentionDetailReport uses a different type, CachedRpt_Fctrk_Retencion.
    ''' </summary>
    Private ListReport As LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado
    Private PdfColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private AttachButton As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' Waiting or progress can be shown through three separate fields: this XtraProgressControl,
    ''' ProgressPanel and SplashManager.
    ''' </summary>
    Private ProgressControl As LORVAVEX.MINETRA.WinForms.XtraProgressControl
    Private DetailReport As LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado
    Private CopyButton As DevExpress.XtraBars.BarButtonItem
    Private DetailGrid As DevExpress.XtraGrid.GridControl
    Private DetailView As DevExpress.XtraGrid.Views.Grid.GridView
    Private DetailGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private SummaryReport As LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado
    Private MoreMenu As DevExpress.XtraBars.BarSubItem
    Private OpenXmlButton As DevExpress.XtraBars.BarButtonItem
    Private ThumbnailColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private ThumbnailEdit As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Private XmlReport As LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado
    Private CloseButton As DevExpress.XtraBars.BarButtonItem
    Private RetentionReport As LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado
    Private ResetButton As DevExpress.XtraBars.BarButtonItem
    Private AmountColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private HelpButton As DevExpress.XtraBars.BarButtonItem
    Private CommentColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private ProgressPanel As DevExpress.XtraWaitForm.ProgressPanel
    Private SettingsButton As DevExpress.XtraBars.BarButtonItem
    Private StartDateEdit As DevExpress.XtraEditors.DateEdit
    Private EndDateEdit As DevExpress.XtraEditors.DateEdit
    Private FilterButton As DevExpress.XtraBars.BarButtonItem
    Private ClearFilterButton As DevExpress.XtraBars.BarButtonItem
    Private IsPaidColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private IsCanceledColumn As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' CanceledCheckEdit is one of three RepositoryItemCheckEdit fields, with SelectionCheckEdit
    ''' and ErrorCheckEdit, so each can carry its own settings.
    ''' </summary>
    Private CanceledCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private MailButton As DevExpress.XtraBars.BarButtonItem
    Private EmailColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private RfcColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private CurrencyCodeColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private ExchangeRateColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private CreatedColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private ModifiedColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private ProviderColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private AuthorColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private CategoryColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private TypeColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private LocationColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private ReferenceNumberColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private ExcelButton As DevExpress.XtraBars.BarButtonItem
    Private RemarkColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private TotalLabel As DevExpress.XtraEditors.LabelControl
    Private ProfileLookUp As DevExpress.XtraEditors.LookUpEdit
    Private ImportXmlButton As DevExpress.XtraBars.BarButtonItem
    Private RetentionDetailReport As LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_Retencion
    Private OpenFileDialog As System.Windows.Forms.OpenFileDialog
    ''' <summary>
    ''' ErrorView is a third GridView besides DetailView. The Error*Column fields, including
    ''' ErrorIndexColumn declared further down, are named to go with it.
    ''' </summary>
    Private ErrorView As DevExpress.XtraGrid.Views.Grid.GridView
    Private ErrorCodeColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private ErrorMessageColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private ErrorDateColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private ErrorSourceColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private ErrorStateColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private ErrorCountColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private ErrorDetailColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private ErrorFileColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private ErrorLineColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private ErrorCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private ErrorButton As DevExpress.XtraBars.BarButtonItem
    Private SplashManager As DevExpress.XtraSplashScreen.SplashScreenManager
    Private ErrorIndexColumn As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' _invoiceSelection holds a GridCheckMarksSelection helper and uses the same underscore prefix
    ''' as the private state fields below.
    ''' </summary>
    Private _invoiceSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection

#Region "Variables"
    ''' <summary>
    ''' Permissions, InvoiceService, GeneralConfig and ImportService have no initializer, so each is
    ''' Nothing until it is assigned. Any member that reads them before that point gets a null
    ''' reference.
    ''' </summary>
    Private Permissions As LORVAVEX.EVRERA.Classes.CLS_PERMISOS
    Private InvoiceService As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.CLS_Invoices
    Private GeneralConfig As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo
    Private ImportService As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_ImportCFDBAL

    ''' <summary>
    ''' _isLoaded, _isBusy and _isDirty start as False, which is already the default for a Boolean
    ''' field, so the initializer only makes the starting value explicit.
    ''' </summary>
    Private _isLoaded As Boolean = False
    Private _isBusy As Boolean = False
    Private _guardataProjectId As Integer = 0
    Private _isDirty As Boolean = False
    ''' <summary>
    ''' Starting at String.Empty instead of Nothing lets string members such as Length be called on
    ''' _connectionString before any real value is set.
    ''' </summary>
    Private _connectionString As String = String.Empty
    ''' <summary>
    ''' The builder starts as Nothing, so it must be created before Append is called on it.
    ''' </summary>
    Private _messageBuilder As System.Text.StringBuilder = Nothing
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Constuctor de la clase
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        'Inicializamos los componentes del formulario.
        InitializeComponent()

    End Sub
#End Region

    ''' <summary>
    ''' With this attribute, the debugger steps over this method when only user code is being
    ''' debugged.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only when the call comes from Dispose() and not from a finalizer. Only
        ' in that case is the component container released. The IsNot Nothing check covers a form
        ' whose container was never created.
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        ' The base call runs whether or not the branch above ran, so the form's own handle and
        ' child controls are still released when _components is Nothing.
        MyBase.Dispose(disposing)
    End Sub

End Class
