' Holds the form's shared state: flags for cancellation, importing, select-all and errors (all
' False at start), invoice and selection tables, an error table and import log that begin as
' Nothing, and a connection string; the constructor only calls InitializeComponent.
Partial Public NotInheritable Class CfdiComprobanteForm
    Private _cancellationApplied As Boolean = False
    Private _isImporting As Boolean = False
    Private _invoiceTable As New DataTable
    Private _errorTable As DataTable
    Private _buttonAdd As New DevExpress.XtraBars.BarButtonItem
    Private _comprobantesPanel As ComprobantesPanel
    Private _currentImport As DateRangeSelector
    Private _mode As String = String.Empty
    Private _selectedTable As New DataTable
    Private _isSelectingAll As Boolean = False
    Private _statusMessage As String
    Private _guardataProjectId As Integer = 0
    Private _hasErrors As Boolean = False
    Private _connectionString As String = String.Empty
    Private _importLog As Text.StringBuilder = Nothing

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
