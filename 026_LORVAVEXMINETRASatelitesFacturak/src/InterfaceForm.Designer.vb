<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InterfaceForm
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InterfaceForm))
        Me.BarManager = New DevExpress.XtraBars.BarManager(Me.components)
        Me.TopBar = New DevExpress.XtraBars.Bar()
        Me.RunButton = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.PlaceholderButton = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.ExitButton = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.StatusBar = New DevExpress.XtraBars.Bar()
        Me.StatusItem = New DevExpress.XtraBars.BarStaticItem()
        Me.TopDock = New DevExpress.XtraBars.BarDockControl()
        Me.BottomDock = New DevExpress.XtraBars.BarDockControl()
        Me.LeftDock = New DevExpress.XtraBars.BarDockControl()
        Me.RightDock = New DevExpress.XtraBars.BarDockControl()
        Me.ButtonImages = New DevExpress.Utils.ImageCollection(Me.components)
        Me.HeaderPanel = New DevExpress.XtraEditors.PanelControl()
        Me.UpperInfoEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LowerInfoEdit = New DevExpress.XtraEditors.TextEdit()
        Me.UpperInfoLabel = New DevExpress.XtraEditors.LabelControl()
        Me.LowerInfoLabel = New DevExpress.XtraEditors.LabelControl()
        Me.MessageGrid = New DevExpress.XtraGrid.GridControl()
        Me.MessageGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.IdColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.DescriptionColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CodeColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.DeclaredColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FlagColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GrantedColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PendingColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CountColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TrayIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ThemeLookAndFeel = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        CType(Me.BarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonImages, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HeaderPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.HeaderPanel.SuspendLayout()
        CType(Me.UpperInfoEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LowerInfoEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MessageGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MessageGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BarManager
        '
        Me.BarManager.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.TopBar, Me.StatusBar})
        Me.BarManager.DockControls.Add(Me.TopDock)
        Me.BarManager.DockControls.Add(Me.BottomDock)
        Me.BarManager.DockControls.Add(Me.LeftDock)
        Me.BarManager.DockControls.Add(Me.RightDock)
        Me.BarManager.Form = Me
        Me.BarManager.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.RunButton, Me.PlaceholderButton, Me.ExitButton, Me.StatusItem})
        Me.BarManager.LargeImages = Me.ButtonImages
        Me.BarManager.MaxItemId = 4
        Me.BarManager.StatusBar = Me.StatusBar
        '
        'TopBar
        '
        Me.TopBar.BarName = "Tools"
        Me.TopBar.DockCol = 0
        Me.TopBar.DockRow = 0
        Me.TopBar.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.TopBar.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.RunButton), New DevExpress.XtraBars.LinkPersistInfo(Me.PlaceholderButton), New DevExpress.XtraBars.LinkPersistInfo(Me.ExitButton)})
        Me.TopBar.OptionsBar.AllowQuickCustomization = False
        Me.TopBar.OptionsBar.UseWholeRow = True
        Me.TopBar.Text = "Tools"
        '
        'RunButton
        '
        Me.RunButton.Caption = "&Cerrar"
        Me.RunButton.Id = 0
        Me.RunButton.LargeImageIndex = 0
        Me.RunButton.Name = "bSalir"
        '
        'PlaceholderButton
        '
        Me.PlaceholderButton.Caption = "C&onfiguracion"
        Me.PlaceholderButton.Id = 1
        Me.PlaceholderButton.LargeImageIndex = 1
        Me.PlaceholderButton.Name = "bConfiguracion"
        '
        'ExitButton
        '
        Me.ExitButton.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.ExitButton.Caption = "&Comenzar"
        Me.ExitButton.Id = 2
        Me.ExitButton.LargeImageIndex = 2
        Me.ExitButton.Name = "bComenzar"
        '
        'StatusBar
        '
        Me.StatusBar.BarName = "Status bar"
        Me.StatusBar.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.StatusBar.DockCol = 0
        Me.StatusBar.DockRow = 0
        Me.StatusBar.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.StatusBar.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.StatusItem)})
        Me.StatusBar.OptionsBar.AllowQuickCustomization = False
        Me.StatusBar.OptionsBar.DrawDragBorder = False
        Me.StatusBar.OptionsBar.UseWholeRow = True
        Me.StatusBar.Text = "Status bar"
        '
        'StatusItem
        '
        Me.StatusItem.Caption = "Mensaje..."
        Me.StatusItem.Id = 3
        Me.StatusItem.Name = "barStaticItem1"
        Me.StatusItem.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'TopDock
        '
        Me.TopDock.CausesValidation = False
        Me.TopDock.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopDock.Location = New System.Drawing.Point(0, 0)
        Me.TopDock.Size = New System.Drawing.Size(684, 63)
        '
        'BottomDock
        '
        Me.BottomDock.CausesValidation = False
        Me.BottomDock.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomDock.Location = New System.Drawing.Point(0, 483)
        Me.BottomDock.Size = New System.Drawing.Size(684, 29)
        '
        'LeftDock
        '
        Me.LeftDock.CausesValidation = False
        Me.LeftDock.Dock = System.Windows.Forms.DockStyle.Left
        Me.LeftDock.Location = New System.Drawing.Point(0, 63)
        Me.LeftDock.Size = New System.Drawing.Size(0, 420)
        '
        'RightDock
        '
        Me.RightDock.CausesValidation = False
        Me.RightDock.Dock = System.Windows.Forms.DockStyle.Right
        Me.RightDock.Location = New System.Drawing.Point(684, 63)
        Me.RightDock.Size = New System.Drawing.Size(0, 420)
        '
        'ButtonImages
        '
        Me.ButtonImages.ImageSize = New System.Drawing.Size(32, 32)
        Me.ButtonImages.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ButtonImages.Images.SetKeyName(0, "door.png")
        Me.ButtonImages.Images.SetKeyName(1, "Config.png")
        Me.ButtonImages.Images.SetKeyName(2, "execute.png")
        '
        'HeaderPanel
        '
        Me.HeaderPanel.Controls.Add(Me.UpperInfoEdit)
        Me.HeaderPanel.Controls.Add(Me.LowerInfoEdit)
        Me.HeaderPanel.Controls.Add(Me.UpperInfoLabel)
        Me.HeaderPanel.Controls.Add(Me.LowerInfoLabel)
        Me.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderPanel.Location = New System.Drawing.Point(0, 63)
        Me.HeaderPanel.Name = "panelControl1"
        Me.HeaderPanel.Size = New System.Drawing.Size(684, 67)
        Me.HeaderPanel.TabIndex = 4
        '
        'UpperInfoEdit
        '
        Me.UpperInfoEdit.Enabled = False
        Me.UpperInfoEdit.Location = New System.Drawing.Point(120, 32)
        Me.UpperInfoEdit.MenuManager = Me.BarManager
        Me.UpperInfoEdit.Name = "txtARCHIVO_V5_ENTRADA"
        Me.UpperInfoEdit.Size = New System.Drawing.Size(552, 20)
        Me.UpperInfoEdit.TabIndex = 3
        Me.UpperInfoEdit.TabStop = False
        Me.UpperInfoEdit.ToolTip = "Ruta del Archivo COMA"
        '
        'LowerInfoEdit
        '
        Me.LowerInfoEdit.Enabled = False
        Me.LowerInfoEdit.Location = New System.Drawing.Point(120, 9)
        Me.LowerInfoEdit.MenuManager = Me.BarManager
        Me.LowerInfoEdit.Name = "txtARCHIVO_COA"
        Me.LowerInfoEdit.Size = New System.Drawing.Size(552, 20)
        Me.LowerInfoEdit.TabIndex = 2
        Me.LowerInfoEdit.TabStop = False
        Me.LowerInfoEdit.ToolTip = "Ruta de la Carpeta de Archivos COA"
        '
        'UpperInfoLabel
        '
        Me.UpperInfoLabel.Location = New System.Drawing.Point(12, 35)
        Me.UpperInfoLabel.Name = "labelControl2"
        Me.UpperInfoLabel.Size = New System.Drawing.Size(92, 13)
        Me.UpperInfoLabel.TabIndex = 1
        Me.UpperInfoLabel.Text = "Archivo V5 Entrada:"
        '
        'LowerInfoLabel
        '
        Me.LowerInfoLabel.Location = New System.Drawing.Point(12, 12)
        Me.LowerInfoLabel.Name = "labelControl1"
        Me.LowerInfoLabel.Size = New System.Drawing.Size(102, 13)
        Me.LowerInfoLabel.TabIndex = 0
        Me.LowerInfoLabel.Text = "Archivo COA Salida:"
        '
        'MessageGrid
        '
        Me.MessageGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MessageGrid.Location = New System.Drawing.Point(0, 130)
        Me.MessageGrid.MainView = Me.MessageGridView
        Me.MessageGrid.MenuManager = Me.BarManager
        Me.MessageGrid.Name = "gridControl1"
        Me.MessageGrid.Size = New System.Drawing.Size(684, 353)
        Me.MessageGrid.TabIndex = 5
        Me.MessageGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.MessageGridView})
        '
        'MessageGridView
        '
        Me.MessageGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.IdColumn, Me.DescriptionColumn, Me.CodeColumn, Me.DeclaredColumn, Me.FlagColumn, Me.GrantedColumn, Me.PendingColumn, Me.CountColumn})
        Me.MessageGridView.GridControl = Me.MessageGrid
        Me.MessageGridView.Name = "gridView1"
        Me.MessageGridView.OptionsView.ShowGroupPanel = False
        '
        'IdColumn
        '
        Me.IdColumn.Caption = "# CAE"
        Me.IdColumn.FieldName = "NROCAE"
        Me.IdColumn.Name = "gridColumn2"
        Me.IdColumn.OptionsColumn.AllowEdit = False
        Me.IdColumn.OptionsColumn.ReadOnly = True
        '
        'DescriptionColumn
        '
        Me.DescriptionColumn.Caption = "ARCHIVOSALIDA"
        Me.DescriptionColumn.FieldName = "ARCHIVOSALIDA"
        Me.DescriptionColumn.Name = "gridColumn3"
        Me.DescriptionColumn.OptionsColumn.AllowEdit = False
        Me.DescriptionColumn.OptionsColumn.ReadOnly = True
        Me.DescriptionColumn.Visible = True
        Me.DescriptionColumn.VisibleIndex = 0
        Me.DescriptionColumn.Width = 281
        '
        'CodeColumn
        '
        Me.CodeColumn.Caption = "FECHAPROCESO"
        Me.CodeColumn.FieldName = "FECHAPROCESO"
        Me.CodeColumn.Name = "gridColumn8"
        Me.CodeColumn.Visible = True
        Me.CodeColumn.VisibleIndex = 1
        '
        'DeclaredColumn
        '
        Me.DeclaredColumn.Caption = "TotDeclaradosC"
        Me.DeclaredColumn.DisplayFormat.FormatString = "{0:N0}"
        Me.DeclaredColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.DeclaredColumn.FieldName = "TOTDECLARADOSC"
        Me.DeclaredColumn.Name = "gridColumn7"
        Me.DeclaredColumn.OptionsColumn.AllowEdit = False
        Me.DeclaredColumn.OptionsColumn.ReadOnly = True
        Me.DeclaredColumn.Visible = True
        Me.DeclaredColumn.VisibleIndex = 2
        Me.DeclaredColumn.Width = 70
        '
        'FlagColumn
        '
        Me.FlagColumn.Caption = "TOTDECLARADOSPC"
        Me.FlagColumn.FieldName = "TOTDECLARADOSPC"
        Me.FlagColumn.Name = "gridColumn4"
        Me.FlagColumn.OptionsColumn.AllowEdit = False
        Me.FlagColumn.OptionsColumn.ReadOnly = True
        Me.FlagColumn.Visible = True
        Me.FlagColumn.VisibleIndex = 3
        Me.FlagColumn.Width = 86
        '
        'GrantedColumn
        '
        Me.GrantedColumn.Caption = "TOTOTORGADOS"
        Me.GrantedColumn.FieldName = "TOTOTORGADOS"
        Me.GrantedColumn.Name = "gridColumn5"
        Me.GrantedColumn.OptionsColumn.AllowEdit = False
        Me.GrantedColumn.OptionsColumn.ReadOnly = True
        Me.GrantedColumn.Visible = True
        Me.GrantedColumn.VisibleIndex = 4
        Me.GrantedColumn.Width = 86
        '
        'PendingColumn
        '
        Me.PendingColumn.Caption = "TOTPENDIENTES"
        Me.PendingColumn.FieldName = "TOTPENDIENTES"
        Me.PendingColumn.Name = "gridColumn6"
        Me.PendingColumn.OptionsColumn.AllowEdit = False
        Me.PendingColumn.OptionsColumn.ReadOnly = True
        Me.PendingColumn.Visible = True
        Me.PendingColumn.VisibleIndex = 5
        Me.PendingColumn.Width = 86
        '
        'CountColumn
        '
        Me.CountColumn.Caption = "ERRORES"
        Me.CountColumn.FieldName = "ERRORES"
        Me.CountColumn.Name = "gridColumn1"
        Me.CountColumn.OptionsColumn.AllowEdit = False
        Me.CountColumn.OptionsColumn.ReadOnly = True
        Me.CountColumn.Visible = True
        Me.CountColumn.VisibleIndex = 6
        Me.CountColumn.Width = 54
        '
        'TrayIcon
        '
        Me.TrayIcon.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.TrayIcon.BalloonTipTitle = "Interface Servicio al Cliente"
        Me.TrayIcon.Icon = CType(resources.GetObject("notifyIcon1.Icon"), System.Drawing.Icon)
        Me.TrayIcon.Text = "Interface Servicio al Cliente"
        Me.TrayIcon.Visible = True
        '
        'ThemeLookAndFeel
        '
        Me.ThemeLookAndFeel.LookAndFeel.SkinName = "iMaginary"
        '
        'InterfaceForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(684, 512)
        Me.Controls.Add(Me.HeaderPanel)
        Me.Controls.Add(Me.MessageGrid)
        Me.Controls.Add(Me.LeftDock)
        Me.Controls.Add(Me.RightDock)
        Me.Controls.Add(Me.BottomDock)
        Me.Controls.Add(Me.TopDock)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ZENTENO_INTERFASE"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Interfase Servicio al Cliente Zenteno PCS"
        CType(Me.BarManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonImages, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HeaderPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.HeaderPanel.ResumeLayout(False)
        Me.HeaderPanel.PerformLayout()
        CType(Me.UpperInfoEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LowerInfoEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MessageGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MessageGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BarManager As DevExpress.XtraBars.BarManager
    Friend WithEvents TopBar As DevExpress.XtraBars.Bar
    Friend WithEvents StatusBar As DevExpress.XtraBars.Bar
    Friend WithEvents TopDock As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BottomDock As DevExpress.XtraBars.BarDockControl
    Friend WithEvents LeftDock As DevExpress.XtraBars.BarDockControl
    Friend WithEvents RightDock As DevExpress.XtraBars.BarDockControl
    Friend WithEvents RunButton As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents PlaceholderButton As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents ExitButton As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents MessageGrid As DevExpress.XtraGrid.GridControl
    Friend WithEvents MessageGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents HeaderPanel As DevExpress.XtraEditors.PanelControl
    Friend WithEvents ButtonImages As DevExpress.Utils.ImageCollection
    Friend WithEvents UpperInfoEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LowerInfoEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents UpperInfoLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LowerInfoLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents IdColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents DescriptionColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FlagColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GrantedColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PendingColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CountColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents DeclaredColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TrayIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents CodeColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents StatusItem As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents ThemeLookAndFeel As DevExpress.LookAndFeel.DefaultLookAndFeel
End Class
