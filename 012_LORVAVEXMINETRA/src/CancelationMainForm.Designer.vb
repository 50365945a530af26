<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CancelationMainForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CancelationMainForm))
        Me.MainPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.CancelationGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.AutomaticToggleItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ExportGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SettingsItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LayoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.GridPanel = New DevExpress.XtraEditors.PanelControl()
        Me.PendingGridControl = New DevExpress.XtraGrid.GridControl()
        Me.PendingGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GroupKeyColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CompanyColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ProjectColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RfcColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.AmountColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TotalColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.DateColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.StateColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ReasonColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.HiddenStatusColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.StatusColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LogListView = New System.Windows.Forms.ListView()
        Me.LogColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.RootGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LogListItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.GridLayoutItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.StatusItem = New DevExpress.XtraBars.BarButtonItem()
        Me.SmallImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.TrayIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl.SuspendLayout()
        CType(Me.GridPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GridPanel.SuspendLayout()
        CType(Me.PendingGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PendingGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RootGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LogListItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridLayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SettingsItem, Me.AutomaticToggleItem})
        Me.RibbonControl.LargeImages = Me.SmallImageCollection
        Me.RibbonControl.MaxItemId = 12
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.MainPage})
        Me.RibbonControl.Size = New System.Drawing.Size(778, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(778, 421)
        Me.ClientPanel.Tag = ""
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        '
        'MainPage
        '
        Me.MainPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.CancelationGroup, Me.ExportGroup})
        Me.MainPage.Name = "MainPage"
        Me.MainPage.Text = ""
        '
        'CancelationGroup
        '
        Me.CancelationGroup.ItemLinks.Add(Me.AutomaticToggleItem)
        Me.CancelationGroup.Name = "CancelationGroup"
        Me.CancelationGroup.Text = ""
        '
        'AutomaticToggleItem
        '
        Me.AutomaticToggleItem.Caption = "Iniciar búsqueda"
        Me.AutomaticToggleItem.Id = 11
        Me.AutomaticToggleItem.ImageOptions.LargeImageIndex = 2
        Me.AutomaticToggleItem.Name = "AutomaticToggleItem"
        Me.AutomaticToggleItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'ExportGroup
        '
        Me.ExportGroup.ItemLinks.Add(Me.SettingsItem)
        Me.ExportGroup.Name = "ExportGroup"
        Me.ExportGroup.Text = ""
        '
        'SettingsItem
        '
        Me.SettingsItem.Caption = ""
        Me.SettingsItem.Id = 10
        Me.SettingsItem.ImageOptions.LargeImageIndex = 4
        Me.SettingsItem.Name = "SettingsItem"
        Me.SettingsItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'LayoutControl
        '
        Me.LayoutControl.Controls.Add(Me.GridPanel)
        Me.LayoutControl.Controls.Add(Me.LogListView)
        Me.LayoutControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl.Name = "LayoutControl"
        Me.LayoutControl.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl.Root = Me.RootGroup
        Me.LayoutControl.Size = New System.Drawing.Size(778, 421)
        Me.LayoutControl.TabIndex = 0
        Me.LayoutControl.Text = "LayoutControl"
        '
        'GridPanel
        '
        Me.GridPanel.Controls.Add(Me.PendingGridControl)
        Me.GridPanel.Location = New System.Drawing.Point(12, 269)
        Me.GridPanel.Name = "GridPanel"
        Me.GridPanel.Size = New System.Drawing.Size(754, 140)
        Me.GridPanel.TabIndex = 6
        Me.GridPanel.Visible = False
        '
        'PendingGridControl
        '
        Me.PendingGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PendingGridControl.Location = New System.Drawing.Point(2, 2)
        Me.PendingGridControl.MainView = Me.PendingGridView
        Me.PendingGridControl.MenuManager = Me.RibbonControl
        Me.PendingGridControl.Name = "PendingGridControl"
        Me.PendingGridControl.Size = New System.Drawing.Size(750, 136)
        Me.PendingGridControl.TabIndex = 5
        Me.PendingGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.PendingGridView})
        Me.PendingGridControl.Visible = False
        '
        'PendingGridView
        '
        Me.PendingGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GroupKeyColumn, Me.CompanyColumn, Me.ProjectColumn, Me.RfcColumn, Me.AmountColumn, Me.TotalColumn, Me.DateColumn, Me.StateColumn, Me.ReasonColumn, Me.HiddenStatusColumn, Me.StatusColumn})
        Me.PendingGridView.GridControl = Me.PendingGridControl
        Me.PendingGridView.Name = "PendingGridView"
        Me.PendingGridView.OptionsBehavior.Editable = False
        Me.PendingGridView.OptionsBehavior.ReadOnly = True
        Me.PendingGridView.OptionsPrint.AutoWidth = False
        Me.PendingGridView.OptionsPrint.ExpandAllDetails = True
        Me.PendingGridView.OptionsPrint.PrintDetails = True
        Me.PendingGridView.OptionsPrint.PrintHorzLines = False
        Me.PendingGridView.OptionsPrint.PrintPreview = True
        Me.PendingGridView.OptionsPrint.PrintVertLines = False
        Me.PendingGridView.OptionsPrint.ShowPrintExportProgress = False
        Me.PendingGridView.OptionsView.ColumnAutoWidth = False
        '
        'GroupKeyColumn
        '
        Me.GroupKeyColumn.Caption = ""
        Me.GroupKeyColumn.FieldName = "rfc_emisor"
        Me.GroupKeyColumn.Name = "GroupKeyColumn"
        Me.GroupKeyColumn.Visible = True
        Me.GroupKeyColumn.VisibleIndex = 5
        Me.GroupKeyColumn.Width = 95
        '
        'CompanyColumn
        '
        Me.CompanyColumn.Caption = ""
        Me.CompanyColumn.FieldName = "rfc_receptor"
        Me.CompanyColumn.Name = "CompanyColumn"
        Me.CompanyColumn.Visible = True
        Me.CompanyColumn.VisibleIndex = 6
        Me.CompanyColumn.Width = 94
        '
        'ProjectColumn
        '
        Me.ProjectColumn.Caption = ""
        Me.ProjectColumn.FieldName = ""
        Me.ProjectColumn.Name = "ProjectColumn"
        Me.ProjectColumn.Visible = True
        Me.ProjectColumn.VisibleIndex = 3
        Me.ProjectColumn.Width = 82
        '
        'RfcColumn
        '
        Me.RfcColumn.Caption = ""
        Me.RfcColumn.FieldName = ""
        Me.RfcColumn.Name = "RfcColumn"
        Me.RfcColumn.Visible = True
        Me.RfcColumn.VisibleIndex = 4
        Me.RfcColumn.Width = 95
        '
        'AmountColumn
        '
        Me.AmountColumn.Caption = ""
        Me.AmountColumn.DisplayFormat.FormatString = ""
        Me.AmountColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.AmountColumn.FieldName = ""
        Me.AmountColumn.Name = "AmountColumn"
        Me.AmountColumn.Visible = True
        Me.AmountColumn.VisibleIndex = 2
        Me.AmountColumn.Width = 93
        '
        'TotalColumn
        '
        Me.TotalColumn.Caption = ""
        Me.TotalColumn.DisplayFormat.FormatString = ""
        Me.TotalColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.TotalColumn.FieldName = ""
        Me.TotalColumn.Name = "TotalColumn"
        Me.TotalColumn.Visible = True
        Me.TotalColumn.VisibleIndex = 0
        Me.TotalColumn.Width = 165
        '
        'DateColumn
        '
        Me.DateColumn.Caption = ""
        Me.DateColumn.FieldName = ""
        Me.DateColumn.Name = "DateColumn"
        Me.DateColumn.Visible = True
        Me.DateColumn.VisibleIndex = 7
        Me.DateColumn.Width = 116
        '
        'StateColumn
        '
        Me.StateColumn.Caption = ""
        Me.StateColumn.FieldName = ""
        Me.StateColumn.Name = "StateColumn"
        Me.StateColumn.Visible = True
        Me.StateColumn.VisibleIndex = 8
        Me.StateColumn.Width = 81
        '
        'ReasonColumn
        '
        Me.ReasonColumn.Caption = ""
        Me.ReasonColumn.FieldName = ""
        Me.ReasonColumn.Name = "ReasonColumn"
        Me.ReasonColumn.Visible = True
        Me.ReasonColumn.VisibleIndex = 9
        Me.ReasonColumn.Width = 270
        '
        'HiddenStatusColumn
        '
        Me.HiddenStatusColumn.Caption = "estatus_cancelacion"
        Me.HiddenStatusColumn.FieldName = "estatus_cancelacion"
        Me.HiddenStatusColumn.Name = "HiddenStatusColumn"
        Me.HiddenStatusColumn.Width = 122
        '
        'StatusColumn
        '
        Me.StatusColumn.Caption = "estatus_cancelacion"
        Me.StatusColumn.FieldName = "estatus_cancelacion_texto"
        Me.StatusColumn.Name = "StatusColumn"
        Me.StatusColumn.Visible = True
        Me.StatusColumn.VisibleIndex = 1
        Me.StatusColumn.Width = 130
        '
        'LogListView
        '
        Me.LogListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.LogColumnHeader})
        Me.LogListView.Location = New System.Drawing.Point(12, 12)
        Me.LogListView.Name = "LogListView"
        Me.LogListView.Size = New System.Drawing.Size(754, 253)
        Me.LogListView.TabIndex = 4
        Me.LogListView.UseCompatibleStateImageBehavior = False
        Me.LogListView.View = System.Windows.Forms.View.Details
        '
        'LogColumnHeader
        '
        Me.LogColumnHeader.Text = ""
        Me.LogColumnHeader.Width = 500
        '
        'RootGroup
        '
        Me.RootGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.RootGroup.GroupBordersVisible = False
        Me.RootGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LogListItem, Me.GridLayoutItem})
        Me.RootGroup.Name = "RootGroup"
        Me.RootGroup.Size = New System.Drawing.Size(778, 421)
        Me.RootGroup.TextVisible = False
        '
        'LogListItem
        '
        Me.LogListItem.Control = Me.LogListView
        Me.LogListItem.Location = New System.Drawing.Point(0, 0)
        Me.LogListItem.Name = "LogListItem"
        Me.LogListItem.Size = New System.Drawing.Size(758, 257)
        Me.LogListItem.TextSize = New System.Drawing.Size(0, 0)
        Me.LogListItem.TextVisible = False
        '
        'GridLayoutItem
        '
        Me.GridLayoutItem.Control = Me.GridPanel
        Me.GridLayoutItem.Location = New System.Drawing.Point(0, 257)
        Me.GridLayoutItem.Name = "GridLayoutItem"
        Me.GridLayoutItem.Size = New System.Drawing.Size(758, 144)
        Me.GridLayoutItem.TextSize = New System.Drawing.Size(0, 0)
        Me.GridLayoutItem.TextVisible = False
        Me.GridLayoutItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'StatusItem
        '
        Me.StatusItem.Caption = "Iniciar búsqueda"
        Me.StatusItem.Id = 9
        Me.StatusItem.Name = "StatusItem"
        Me.StatusItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'SmallImageCollection
        '
        Me.SmallImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.SmallImageCollection.ImageStream = CType(resources.GetObject("SmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageCollection.Images.SetKeyName(0, "")
        Me.SmallImageCollection.Images.SetKeyName(1, "")
        Me.SmallImageCollection.Images.SetKeyName(2, "")
        Me.SmallImageCollection.Images.SetKeyName(3, "")
        Me.SmallImageCollection.Images.SetKeyName(4, "")
        '
        'TrayIcon
        '
        Me.TrayIcon.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.TrayIcon.Icon = CType(resources.GetObject("TrayIcon.Icon"), System.Drawing.Icon)
        Me.TrayIcon.Text = ""
        '
        'CancelationMainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(778, 582)
        Me.Name = "CancelationMainForm"
        Me.Text = ""
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl.ResumeLayout(False)
        CType(Me.GridPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GridPanel.ResumeLayout(False)
        CType(Me.PendingGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PendingGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RootGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LogListItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridLayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents SettingsItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents MainPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents CancelationGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ExportGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents LayoutControl As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LogListView As System.Windows.Forms.ListView
    Friend WithEvents RootGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LogListItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents StatusItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents AutomaticToggleItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LogColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents PendingGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents PendingGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GroupKeyColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CompanyColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ProjectColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RfcColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents AmountColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TotalColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents DateColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents StateColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ReasonColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents HiddenStatusColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents StatusColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridPanel As DevExpress.XtraEditors.PanelControl
    Friend WithEvents GridLayoutItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SmallImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents TrayIcon As System.Windows.Forms.NotifyIcon
End Class
