' Holds the fields, constants, constructor, option setters and load handling of a ribbon window
' that lists invoice cancellations in a DevExpress grid. The setters only store the cancellation
' kind and automatic mode, and the constructor resets the mode to False. On Load, handlers are
' wired to two ribbon buttons and the grid view. The configuration is then read, and the grid is
' bound to a newly built cancellation table. The reload button repeats only that binding step.
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class InvoiceCancellationForm
    Inherits eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms
    Private _components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Designer-owned ribbon, layout and grid controls; each stays Nothing until something assigns
    ''' it.
    ''' </summary>
    Private _mainPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Private _addButton As DevExpress.XtraBars.BarButtonItem
    Private _editButton As DevExpress.XtraBars.BarButtonItem
    Private _deleteButton As DevExpress.XtraBars.BarButtonItem
    Private _printButton As DevExpress.XtraBars.BarButtonItem
    Private _actionsGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _exportButton As DevExpress.XtraBars.BarButtonItem
    Private _invoiceNumberColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _cancelDateColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _reportButton As DevExpress.XtraBars.BarButtonItem
    Private _reportsGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _filtersGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _refreshButton As DevExpress.XtraBars.BarButtonItem
    Private _statusGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private _moreMenu As DevExpress.XtraBars.BarSubItem
    Private _imageList As DevExpress.Utils.ImageCollection
    Private _layoutControl As DevExpress.XtraLayout.LayoutControl
    Private _statusLabel As DevExpress.XtraEditors.LabelControl
    Private _gridControl As DevExpress.XtraGrid.GridControl
    Private _uuidColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _rfcColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _clientNameColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private DateColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _issueDateColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private CfdiCancellationService As DevExpress.XtraGrid.Columns.GridColumn
    Private _detailGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Private _cancelReasonColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _folioColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _seriesColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _amountColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _taxColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _currencyColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _receiverRfcColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _unnamedColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _issuerRfcColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _detailUuidColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _paymentMethodColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _paymentFormColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _useCfdiColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _postalCodeColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _subtotalColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _discountColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _retentionColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _transferredColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _requestDateColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _cancelledByColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _approvalColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _selectEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _cancelEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _approvedEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Private _rootGroup As DevExpress.XtraLayout.LayoutControlGroup
    Private _gridItem As DevExpress.XtraLayout.LayoutControlItem
    Private _labelItem As DevExpress.XtraLayout.LayoutControlItem
    Private _infoLabel As DevExpress.XtraEditors.LabelControl
    Private _statusItem As DevExpress.XtraLayout.LayoutControlItem
    Private _closeButton As DevExpress.XtraBars.BarButtonItem

#Region "Variables"

    ''' <summary>
    ''' Starts empty with every instance, so no column group exists until code adds one.
    ''' </summary>
    Private _columnGroups As New Dictionary(Of String, List(Of String))()
    ''' <summary>
    ''' Initialized from the global ProjectCode before the constructor body runs.
    ''' </summary>
    Private _configFilePath As String = LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode
    Private CancelConfig As CLS_CancelacionConfig_Info
    Private _backgroundCallback As LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack
    Private _loadingSplash As LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash
    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Private _cancellationTable As DataTable
    ''' <summary>
    ''' If SetCancelationType is never called, this keeps the enum's zero value.
    ''' </summary>
    Private _cancellationType As CLS_FacturasCancelacion_Info.eTipoCancelacion
    ''' <summary>
    ''' Starts False for every new window.
    ''' </summary>
    Private _initialized As Boolean
    ''' <summary>Whether the option opened the window in automatic mode (its second parameter).</summary>
    Private _automaticMode As Boolean

    ''' <summary>The pending cancellations' columns: the cancellation book's own, and the three the window adds.</summary>
    Private Const COL_ID_CANCEL_ATTEMP As String = "ID_FACTURA_CANCELACION"
    ''' <summary>
    ''' Column names are compared as exact strings, so they must match the table's column names as
    ''' spelled here.
    ''' </summary>
    Private Const COL_ESTATUS_CANCELACION As String = "ID_ESTATUS_CANCELACION"
    Private Const COL_UUID As String = "UUID"
    Private Const COL_ESTATUS As String = "estado"
    Private Const COL_ESTATUS_EBOOK As String = "Mssg"
    Private Const COL_VERIFICADO As String = "IsProduction"
    ''' <summary>The eBook status of a row without UUID.</summary>
    Private Const strNA As String = "N/A"

    ''' <summary>The books whose presence ProcessCancelationsByStatus checks, as the cancellation window checks them.</summary>
    Private NotInheritable Class V33
        ''' <summary>
        ''' Fixed names for the two books.
        ''' </summary>
        Public Const EMITIDOSBOOK As String = "AuditaNET"
        Public Const SATBOOK As String = "ComprobantesSAT"
    End Class

    ''' <summary>The data sources ProcessCancelationsByStatus completes the requests from, under the names the configuration gives them.</summary>
    Private NotInheritable Class eFacturasCoreConfig
        ''' <summary>
        ''' Names as the configuration gives them; the spellings must match the configuration
        ''' exactly.
        ''' </summary>
        Public Const VersionId_32 As String = "COMPROBANTESSAT"
        Public Const VersionId_33 As String = "GUARDATA"
        Public Const VersionId_Facturas As String = "CFDRERECIBOS"
    End Class

#End Region

#Region " Constructor "

    Public Sub New()

        ' Runs before InitializeComponent, so a new window always starts in manual mode; a caller
        ' wanting automatic mode must call SetAutomaticMode(True) after construction.
        Me.SetAutomaticMode(False)
        ' Llamada necesaria para el diseñador.
        Me.InitializeComponent()
    End Sub

#End Region

#Region " Options "

    ''' <summary>The kind of cancellation the window shows (0 issued, 1 received), set by the option that opens it.</summary>
    Public Sub SetCancelationType(ByVal Value As CLS_FacturasCancelacion_Info.eTipoCancelacion)
        ' Only stores the value; nothing is reloaded here, so the grid reflects the new kind only
        ' at the next load or reload.
        _cancellationType = Value
    End Sub

    Public Sub SetAutomaticMode(ByVal Value As Boolean)
        ' Only stores the flag, with no other effect.
        _automaticMode = Value
    End Sub

#End Region

#Region " Load "

    ''' <summary>
    ''' As the cancellation window loads: its settings, then the pending cancellations in the grid. The
    ''' designer's filter and reload buttons and the grid's row events get their handlers here.
    ''' </summary>
    Private Sub HandleFormLoad(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' These handlers are attached at load rather than by the designer, so the buttons and grid
        ' events do nothing before the form loads.
        AddHandler BarButtonItem5.ItemClick, AddressOf ToggleFindPanel
        AddHandler BarButtonItem3.ItemClick, AddressOf ReloadCancellations
        AddHandler GridView1.RowStyle, AddressOf ApplyRowStyle
        AddHandler GridView1.SelectionChanged, AddressOf UnselectOtherRows
        ' Order matters: if LoadCancelationConfig throws, control jumps to the Catch and
        ' ReloadCancellations is skipped, so the grid stays unbound.
        Try
            LoadCancelationConfig()
            ' Me and Nothing stand in for the click arguments, which ReloadCancellations never
            ' reads. It catches its own errors, so a failed data load shows its bare message
            ' rather than the "Error al cargar" text below.
            ReloadCancellations(Me, Nothing)
        Catch ex As Exception
            ' The window stays open after the message; only the steps after the failing call are
            ' lost.
            MessageBox.Show(String.Format("Error al cargar: {0}", ex.Message), "CancelaNET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>"Recargar": the pending cancellations of the window's kind, read again.</summary>
    Private Sub ReloadCancellations(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            ' If GetCancelationTable throws, the assignment never happens, so the grid keeps
            ' whatever source it was showing; on success the whole source is replaced.
            GridControl1.DataSource = GetCancelationTable(False)
        Catch ex As Exception
            ' The message box reports the failure to the user and lets the window carry on;
            ' nothing here retries.
            MessageBox.Show(ex.Message, "CancelaNET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

#End Region

End Class
