' Declares the controls and working state of a ribbon form whose layout holds a status label and
' an invoice grid with a main view and a detail view, driven by ribbon buttons grouped into file,
' action, view and export groups. The constructor first builds the controls, then gives the
' inherited form a new empty string dictionary, then rewrites the main view's column, summary and
' preview field names in upper case. Further fields keep the cancellation configuration, a
' background callback, a loading splash, a cancellation type, a selected RFC, a count, parameter
' values and a project id for the class's members.
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.MINETRA.Classes
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.EVRERA.Database

Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.Utils

Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.Controls
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_FacturasCancelacion_Info

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class CancellationForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared WithEvents, so any handler that names one of these fields in a Handles clause is
    ''' detached from the old control and attached to the new one whenever the field is reassigned.
    ''' </summary>
    Friend WithEvents _ribbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents _saveButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _printButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _exportButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _refreshButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _actionsGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents _cancelButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _idColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _dateColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _filterButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _viewGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents _exportGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents _checkButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _fileGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents _exportMenu As DevExpress.XtraBars.BarSubItem
    Friend WithEvents _imageList As DevExpress.Utils.ImageCollection
    Friend WithEvents _layoutPanel As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents _statusLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents _invoiceGrid As DevExpress.XtraGrid.GridControl
    Friend WithEvents _mainGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents _folioColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _serieColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _rfcColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _issueDateColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _totalColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CfdiDispatcher As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _detailGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents _uuidColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _reasonColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _subtotalColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _taxColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _receiverColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _issuerColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _currencyColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _statusColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _referenceColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _notesColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _paidColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _balanceColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _createdColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _modifiedColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _userColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _branchColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _warehouseColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _customerColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _supplierColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _conceptColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _cancelledColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents _selectCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents _cancelCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents _activeCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents _layoutRoot As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents _captionLayoutItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents _actionButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents _gridLayoutItem As DevExpress.XtraLayout.LayoutControlItem

#Region " Propiedades "
    ''' <summary>
    ''' Starts empty for every form instance: each string key maps to its own list of strings.
    ''' </summary>
    Private _groupedFields As New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Field initializers run before the constructor body, so this already holds CONFIG.ProjectCode
    ''' by the time InitializeComponent is called.
    ''' </summary>
    Private _configFilePath As String = LORVAVEX.EVRERA.[GLOBAL].CONFIG.ProjectCode
#End Region

#Region " Constructor "
    ''' <summary>
    ''' The order matters: the grid view and its columns exist only after InitializeComponent, so
    ''' the renaming loop below must come after that call.
    ''' </summary>
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.SetPendingChanges(New Dictionary(Of String, String))

        ' Each column's FieldName is upper-cased and trimmed, so " folio " becomes "FOLIO" and
        ' "Total" becomes "TOTAL". Only the main view is walked, so the detail view's columns keep
        ' their names as designed.
        For Each colTemp As GridColumn In Me._mainGridView.Columns
            colTemp.FieldName = colTemp.FieldName.ToUpper.Trim
            ' Each summary item gets the same rewrite as its column, so a summary on "total" still
            ' names the same field as the column, now called "TOTAL".
            For Each col_Sumario As GridColumnSummaryItem In colTemp.Summary
                col_Sumario.FieldName = col_Sumario.FieldName.ToUpper.Trim
            Next
        Next
        ' The preview field is upper-cased like the columns but not trimmed, so any surrounding
        ' spaces stay in it.
        Me._mainGridView.PreviewFieldName = Me._mainGridView.PreviewFieldName.ToUpper
    End Sub
#End Region

#Region " Propiedades "
    Private _cancelConfig As CLS_CancelacionConfig_Info
    Private _backgroundCallback As CLS_BackgroundCallBack
    Private _loadingSplash As CTRL_LoadingSplash
    ''' <summary>
    ''' Holds a value of the eTipoCancelacion type.
    ''' </summary>
    Private _cancelationType As eTipoCancelacion
    Private _selectedRfc As String
    Private _pendingCount As Integer

    Private _parameterValues As Dictionary(Of String, String)
    ''' <summary>
    ''' Stored as a string, next to the name-to-value dictionary above.
    ''' </summary>
    Private _currentProjectId As String

    ''' <summary>The data source whose pending answers are handed to the external tool (its declaration is missing: it holds its name).</summary>
    Private Const QUERY_LECTURA_MICROSIP As String = "QUERY_LECTURA_MICROSIP"

    ''' <summary>The steps the sending of cancellation requests reports (their declarations are missing: each holds its name).</summary>
    Private NotInheritable Class BackgroundWorkStep
        ''' <summary>
        ''' These are Public Const members of a Private nested class, so they can be used only from
        ''' code inside CancellationForm.
        ''' </summary>
        Public Const Obteniendo_uuidEnviar As String = "Obteniendo_uuidEnviar"
        Public Const Enviando_PeticionesCancelacion As String = "Enviando_PeticionesCancelacion"
        Public Const Enviado_PeticionCancelacion As String = "Enviado_PeticionCancelacion"
        Public Const Error_EnviarPeticionesCancelacion As String = "Error_EnviarPeticionesCancelacion"
        ''' <summary>
        ''' The three Theme_ values and the Error_ values keep the same rule as the others: each
        ''' string is the text of its own identifier, so renaming a constant without changing its
        ''' string makes the two differ.
        ''' </summary>
        Public Const Theme_Completed As String = "Theme_Completed"
        Public Const Error_Theme As String = "Error_Theme"
        Public Const Theme_Terminated As String = "Theme_Terminated"
    End Class
#End Region

End Class
