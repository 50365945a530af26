' Declares the controls of a ribbon form that edits cancellation settings, judging by its field
' types. The controls are a ribbon page with one button, and a layout control holding spin, check
' and time editors, a grid and buttons. A tab control with two pages adds a split container that
' holds a rule grid with add and remove buttons, plus a search layout. The constructor reads the
' project code from global configuration and then builds the controls through InitializeComponent.
Imports DevExpress.XtraBars.Ribbon
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class CancellationConfigForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Standard designer-style holder for the form's non-visual components, typed as the framework
    ''' IContainer interface.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Ribbon elements for the inherited ribbon form: one button placed in a group on a single
    ''' page.
    ''' </summary>
    Private _barButton As DevExpress.XtraBars.BarButtonItem
    Private _ribbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Private _ribbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup

    ''' <summary>
    ''' Each editor below is paired with a LayoutControlItem that positions it inside the layout's
    ''' root group, so renaming or removing an editor means handling its item as well.
    ''' </summary>
    Private _layoutControl As DevExpress.XtraLayout.LayoutControl
    Private _rootLayoutGroup As DevExpress.XtraLayout.LayoutControlGroup
    Private _intervalSpinEdit As DevExpress.XtraEditors.SpinEdit
    Private _intervalItem As DevExpress.XtraLayout.LayoutControlItem
    Private _enabledCheckEdit As DevExpress.XtraEditors.CheckEdit
    Private _enabledItem As DevExpress.XtraLayout.LayoutControlItem
    Private _runButton As DevExpress.XtraEditors.SimpleButton
    Private _layoutItem As DevExpress.XtraLayout.LayoutControlItem
    Private _startTimeEdit As DevExpress.XtraEditors.TimeEdit
    Private _startTimeItem As DevExpress.XtraLayout.LayoutControlItem
    Private _dataGrid As DevExpress.XtraGrid.GridControl
    Private _dataGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Private _dataGridItem As DevExpress.XtraLayout.LayoutControlItem
    Private _clearButton As DevExpress.XtraEditors.SimpleButton
    Private _clearButtonItem As DevExpress.XtraLayout.LayoutControlItem
    Private _retryCountSpinEdit As DevExpress.XtraEditors.SpinEdit
    Private _retryCountItem As DevExpress.XtraLayout.LayoutControlItem
    Private _timeoutSpinEdit As DevExpress.XtraEditors.SpinEdit
    Private _timeoutItem As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' The grid column and the repository time edit go together: the repository item is the
    ''' in-place editor used for cells, not a control of its own.
    ''' </summary>
    Private _timeColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _timeRepositoryEdit As DevExpress.XtraEditors.Repository.RepositoryItemTimeEdit
    Private _thresholdSpinEdit As DevExpress.XtraEditors.SpinEdit
    Private _thresholdItem As DevExpress.XtraLayout.LayoutControlItem
    Private _separatorLabelItem As DevExpress.XtraLayout.SimpleLabelItem
    Private _autoCancelCheckEdit As DevExpress.XtraEditors.CheckEdit
    Private _autoCancelItem As DevExpress.XtraLayout.LayoutControlItem

    ''' <summary>
    ''' Two tab pages share one tab control; the split container and detail layout hold the rule
    ''' editing area.
    ''' </summary>
    Private _tabControl As DevExpress.XtraTab.XtraTabControl
    Private _mainTabPage As DevExpress.XtraTab.XtraTabPage
    Private _secondaryTabPage As DevExpress.XtraTab.XtraTabPage
    Private _splitContainer As DevExpress.XtraEditors.SplitContainerControl
    Private _detailLayoutControl As DevExpress.XtraLayout.LayoutControl
    Private _unnamedButton As DevExpress.XtraEditors.SimpleButton
    Private _removeButton As DevExpress.XtraEditors.SimpleButton
    ''' <summary>
    ''' The rule grid edits two columns, with a lookup repository item and a text repository item
    ''' available as their in-place editors.
    ''' </summary>
    Private _ruleGrid As DevExpress.XtraGrid.GridControl
    Private _ruleGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Private _ruleNameColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _ruleValueColumn As DevExpress.XtraGrid.Columns.GridColumn
    Private _ruleTypeLookUpEdit As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Private _ruleTextEdit As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Private _detailLayoutGroup As DevExpress.XtraLayout.LayoutControlGroup
    Private _ruleGridItem As DevExpress.XtraLayout.LayoutControlItem
    Private _addButtonItem As DevExpress.XtraLayout.LayoutControlItem
    Private _removeButtonItem As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' Separate layout control for the search controls, with empty space items that pad the filter
    ''' and footer rows.
    ''' </summary>
    Private _searchLayoutControl As DevExpress.XtraLayout.LayoutControl
    Private _searchButton As DevExpress.XtraEditors.SimpleButton
    Private _clearSearchButton As DevExpress.XtraEditors.SimpleButton
    Private _searchLookUpEdit As DevExpress.XtraEditors.LookUpEdit
    Private _searchTextEdit As DevExpress.XtraEditors.TextEdit
    Private _searchLabel As DevExpress.XtraEditors.LabelControl
    Private _searchLayoutGroup As DevExpress.XtraLayout.LayoutControlGroup
    Private _searchLookUpItem As DevExpress.XtraLayout.LayoutControlItem
    Private _searchEmptySpaceItem As DevExpress.XtraLayout.EmptySpaceItem
    Private _searchTextItem As DevExpress.XtraLayout.LayoutControlItem
    Private _searchButtonItem As DevExpress.XtraLayout.LayoutControlItem
    Private _clearSearchButtonItem As DevExpress.XtraLayout.LayoutControlItem
    Private _searchLabelItem As DevExpress.XtraLayout.LayoutControlItem
    Private _filterEmptySpaceItem As DevExpress.XtraLayout.EmptySpaceItem
    Private _footerEmptySpaceItem As DevExpress.XtraLayout.EmptySpaceItem
    Private _activeCheckEdit As DevExpress.XtraEditors.CheckEdit
    Private _activeItem As DevExpress.XtraLayout.LayoutControlItem
    Private _codeTextEdit As DevExpress.XtraEditors.TextEdit
    Private _codeItem As DevExpress.XtraLayout.LayoutControlItem
    Private _exportButton As DevExpress.XtraEditors.SimpleButton
    Private _exportButtonItem As DevExpress.XtraLayout.LayoutControlItem
    ''' <summary>
    ''' Image collection that can supply icons to buttons or ribbon items.
    ''' </summary>
    Private _imageCollection As DevExpress.Utils.ImageCollection
    Private _statusComboBox As DevExpress.XtraEditors.ComboBoxEdit
    Private _statusItem As DevExpress.XtraLayout.LayoutControlItem

    ''' <summary>
    ''' Plain WinForms labels, unlike the DevExpress LabelControl used in search, still placed
    ''' through their own layout items.
    ''' </summary>
    Private _startLabel As Label
    Private _endLabel As Label
    Private _minDaysSpinEdit As DevExpress.XtraEditors.SpinEdit
    Private _maxDaysSpinEdit As DevExpress.XtraEditors.SpinEdit
    Private _separatorItem As DevExpress.XtraLayout.SimpleSeparator
    Private _minDaysItem As DevExpress.XtraLayout.LayoutControlItem
    Private _maxDaysItem As DevExpress.XtraLayout.LayoutControlItem
    Private _startLabelItem As DevExpress.XtraLayout.LayoutControlItem
    Private _endLabelItem As DevExpress.XtraLayout.LayoutControlItem
    Private _reasonComboBox As DevExpress.XtraEditors.ComboBoxEdit
    Private _reasonItem As DevExpress.XtraLayout.LayoutControlItem

    ''' <summary>
    ''' Project code captured once when the form is constructed.
    ''' </summary>
    Private _projectCode As String
    ''' <summary>
    ''' Holds the cancellation configuration object of type CLS_CancelacionConfig_Info; the
    ''' constructor does not assign it.
    ''' </summary>
    Private _cancellationConfig As CLS_CancelacionConfig_Info

    Public Sub New()
        ' Assigned before InitializeComponent, so the project code is already set while the
        ' controls are built.
        _projectCode = LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode
        InitializeComponent()
    End Sub

End Class
