<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TrainingProjectForm
	Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

	'Form reemplaza a Dispose para limpiar la lista de componentes.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Requerido por el Diseñador de Windows Forms
	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TrainingProjectForm))
		Me.RibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
		Me.RibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
		Me.ExportExcelItem = New DevExpress.XtraBars.BarButtonItem()
		Me.PrintPreviewItem = New DevExpress.XtraBars.BarButtonItem()
		Me.LargeImageCollection = New DevExpress.Utils.ImageCollection()
		Me.VideoLinkEdit = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
		Me.ActionButtonEdit = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
		Me.HyperLinkEditItem = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
		Me.GridView = New DevExpress.XtraGrid.Views.Grid.GridView()
		Me.SatelliteNameColumn = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.SatelliteCodeColumn = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.TrainingIdColumn = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.ProjectIdColumn = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.LinkColumn = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.VideoUrlColumn = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.StatusColumn = New DevExpress.XtraGrid.Columns.GridColumn()
		Me.GridControl = New DevExpress.XtraGrid.GridControl()
		Me.LinkButtonEdit = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
		Me.ProgressPanel = New DevExpress.XtraWaitForm.ProgressPanel()
		CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.ClientPanel.SuspendLayout()
		CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.VideoLinkEdit, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ActionButtonEdit, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.HyperLinkEditItem, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GridView, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GridControl, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LinkButtonEdit, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'RibbonControl
		'
		Me.RibbonControl.ExpandCollapseItem.Id = 0
		Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.ExportExcelItem, Me.PrintPreviewItem})
		Me.RibbonControl.LargeImages = Me.LargeImageCollection
		Me.RibbonControl.MaxItemId = 10
		Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage})
		Me.RibbonControl.Size = New System.Drawing.Size(863, 144)
		'
		'ClientPanel
		'
		Me.ClientPanel.Controls.Add(Me.ProgressPanel)
		Me.ClientPanel.Controls.Add(Me.GridControl)
		Me.ClientPanel.Location = New System.Drawing.Point(0, 144)
		Me.ClientPanel.Size = New System.Drawing.Size(863, 404)
		'
		'GeneralSmallImageCollection
		'
		Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject(ResourceStrings.GetString(589864781)), DevExpress.Utils.ImageCollectionStreamer)
		Me.GeneralSmallImageCollection.Images.SetKeyName(0, ResourceStrings.GetString(589864831))
		Me.GeneralSmallImageCollection.Images.SetKeyName(1, ResourceStrings.GetString(589864841))
		Me.GeneralSmallImageCollection.Images.SetKeyName(2, ResourceStrings.GetString(589864855))
		Me.GeneralSmallImageCollection.Images.SetKeyName(3, ResourceStrings.GetString(589864866))
		'
		'RibbonPage
		'
		Me.RibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup})
		Me.RibbonPage.Name = ResourceStrings.GetString(589864883)
		Me.RibbonPage.Text = ResourceStrings.GetString(589864897)
		'
		'RibbonPageGroup
		'
		Me.RibbonPageGroup.ItemLinks.Add(Me.ExportExcelItem)
		Me.RibbonPageGroup.ItemLinks.Add(Me.PrintPreviewItem)
		Me.RibbonPageGroup.Name = ResourceStrings.GetString(589864933)
		Me.RibbonPageGroup.Text = ResourceStrings.GetString(589864462)
		'
		'ExportExcelItem
		'
		Me.ExportExcelItem.Caption = ResourceStrings.GetString(589864475)
		Me.ExportExcelItem.Id = 8
		Me.ExportExcelItem.LargeImageIndex = 0
		Me.ExportExcelItem.Name = ResourceStrings.GetString(589864484)
		'
		'PrintPreviewItem
		'
		Me.PrintPreviewItem.Caption = ResourceStrings.GetString(589864516)
		Me.PrintPreviewItem.Id = 9
		Me.PrintPreviewItem.LargeImageIndex = 1
		Me.PrintPreviewItem.Name = ResourceStrings.GetString(589864529)
		'
		'LargeImageCollection
		'
		Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
		Me.LargeImageCollection.ImageStream = CType(resources.GetObject(ResourceStrings.GetString(589864566)), DevExpress.Utils.ImageCollectionStreamer)
		Me.LargeImageCollection.Images.SetKeyName(0, ResourceStrings.GetString(589864623))
		Me.LargeImageCollection.Images.SetKeyName(1, ResourceStrings.GetString(589864633))
		'
		'VideoLinkEdit
		'
		Me.VideoLinkEdit.AutoHeight = False
		Me.VideoLinkEdit.Name = ResourceStrings.GetString(589864640)
		Me.VideoLinkEdit.NullText = ResourceStrings.GetString(589864697)
		'
		'ActionButtonEdit
		'
		Me.ActionButtonEdit.AutoHeight = False
		Me.ActionButtonEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
		Me.ActionButtonEdit.Name = ResourceStrings.GetString(589863177)
		'
		'HyperLinkEditItem
		'
		Me.HyperLinkEditItem.AutoHeight = False
		Me.HyperLinkEditItem.Name = ResourceStrings.GetString(589863204)
		Me.HyperLinkEditItem.NullText = ResourceStrings.GetString(589863258)
		'
		'GridView
		'
		Me.GridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.SatelliteNameColumn, Me.SatelliteCodeColumn, Me.TrainingIdColumn, Me.ProjectIdColumn, Me.LinkColumn, Me.VideoUrlColumn, Me.StatusColumn})
		Me.GridView.GridControl = Me.GridControl
		Me.GridView.Name = ResourceStrings.GetString(589863275)
		'
		'SatelliteNameColumn
		'
		Me.SatelliteNameColumn.Caption = ResourceStrings.GetString(589863280)
		Me.SatelliteNameColumn.FieldName = ResourceStrings.GetString(589863297)
		Me.SatelliteNameColumn.Name = ResourceStrings.GetString(589863343)
		Me.SatelliteNameColumn.OptionsColumn.AllowEdit = False
		Me.SatelliteNameColumn.OptionsColumn.ReadOnly = True
		Me.SatelliteNameColumn.Visible = True
		Me.SatelliteNameColumn.VisibleIndex = 1
		'
		'SatelliteCodeColumn
		'
		Me.SatelliteCodeColumn.Caption = ResourceStrings.GetString(589872741)
		Me.SatelliteCodeColumn.FieldName = ResourceStrings.GetString(589872874)
		Me.SatelliteCodeColumn.Name = ResourceStrings.GetString(589863349)
		Me.SatelliteCodeColumn.OptionsColumn.AllowEdit = False
		Me.SatelliteCodeColumn.OptionsColumn.ReadOnly = True
		Me.SatelliteCodeColumn.Visible = True
		Me.SatelliteCodeColumn.VisibleIndex = 2
		'
		'TrainingIdColumn
		'
		Me.TrainingIdColumn.Caption = ResourceStrings.GetString(589863385)
		Me.TrainingIdColumn.FieldName = ResourceStrings.GetString(589863393)
		Me.TrainingIdColumn.Name = ResourceStrings.GetString(589862926)
		Me.TrainingIdColumn.OptionsColumn.AllowEdit = False
		Me.TrainingIdColumn.OptionsColumn.ReadOnly = True
		Me.TrainingIdColumn.Visible = True
		Me.TrainingIdColumn.VisibleIndex = 0
		'
		'ProjectIdColumn
		'
		Me.ProjectIdColumn.Caption = ResourceStrings.GetString(589862929)
		Me.ProjectIdColumn.FieldName = ResourceStrings.GetString(589862961)
		Me.ProjectIdColumn.Name = ResourceStrings.GetString(589863003)
		Me.ProjectIdColumn.OptionsColumn.AllowEdit = False
		Me.ProjectIdColumn.OptionsColumn.ReadOnly = True
		'
		'LinkColumn
		'
		Me.LinkColumn.Caption = ResourceStrings.GetString(589863035)
		Me.LinkColumn.ColumnEdit = Me.HyperLinkEditItem
		Me.LinkColumn.Name = ResourceStrings.GetString(589863070)
		Me.LinkColumn.Visible = True
		Me.LinkColumn.VisibleIndex = 5
		'
		'VideoUrlColumn
		'
		Me.VideoUrlColumn.Caption = ResourceStrings.GetString(589863080)
		Me.VideoUrlColumn.ColumnEdit = Me.VideoLinkEdit
		Me.VideoUrlColumn.FieldName = ResourceStrings.GetString(589863096)
		Me.VideoUrlColumn.Name = ResourceStrings.GetString(589863105)
		Me.VideoUrlColumn.Visible = True
		Me.VideoUrlColumn.VisibleIndex = 4
		'
		'StatusColumn
		'
		Me.StatusColumn.Caption = ResourceStrings.GetString(589863139)
		Me.StatusColumn.FieldName = ResourceStrings.GetString(589863688)
		Me.StatusColumn.Name = ResourceStrings.GetString(589863723)
		Me.StatusColumn.OptionsColumn.AllowEdit = False
		Me.StatusColumn.OptionsColumn.ReadOnly = True
		Me.StatusColumn.Visible = True
		Me.StatusColumn.VisibleIndex = 3
		'
		'GridControl
		'
		Me.GridControl.Dock = System.Windows.Forms.DockStyle.Fill
		Me.GridControl.Location = New System.Drawing.Point(0, 0)
		Me.GridControl.MainView = Me.GridView
		Me.GridControl.MenuManager = Me.RibbonControl
		Me.GridControl.Name = ResourceStrings.GetString(589863755)
		Me.GridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.VideoLinkEdit, Me.ActionButtonEdit, Me.HyperLinkEditItem, Me.LinkButtonEdit})
		Me.GridControl.Size = New System.Drawing.Size(863, 404)
		Me.GridControl.TabIndex = 0
		Me.GridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView})
		'
		'LinkButtonEdit
		'
		Me.LinkButtonEdit.AutoHeight = False
		Me.LinkButtonEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
		Me.LinkButtonEdit.ButtonsStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
		Me.LinkButtonEdit.Name = ResourceStrings.GetString(589863789)
		Me.LinkButtonEdit.NullText = ResourceStrings.GetString(589863821)
		'
		'ProgressPanel
		'
		Me.ProgressPanel.Appearance.BackColor = System.Drawing.Color.Transparent
		Me.ProgressPanel.Appearance.Options.UseBackColor = True
		Me.ProgressPanel.AppearanceCaption.Font = New System.Drawing.Font(ResourceStrings.GetString(589858035), 12.0!)
		Me.ProgressPanel.AppearanceCaption.Options.UseFont = True
		Me.ProgressPanel.AppearanceDescription.Font = New System.Drawing.Font(ResourceStrings.GetString(589858035), 8.25!)
		Me.ProgressPanel.AppearanceDescription.Options.UseFont = True
		Me.ProgressPanel.Caption = ResourceStrings.GetString(589863838)
		Me.ProgressPanel.Description = ResourceStrings.GetString(589863867)
		Me.ProgressPanel.Location = New System.Drawing.Point(326, 97)
		Me.ProgressPanel.LookAndFeel.SkinName = ResourceStrings.GetString(589863903)
		Me.ProgressPanel.LookAndFeel.UseDefaultLookAndFeel = False
		Me.ProgressPanel.LookAndFeel.UseWindowsXPTheme = True
		Me.ProgressPanel.Name = ResourceStrings.GetString(589863891)
		Me.ProgressPanel.Size = New System.Drawing.Size(270, 66)
		Me.ProgressPanel.TabIndex = 1
		Me.ProgressPanel.Text = ResourceStrings.GetString(589863838)
		Me.ProgressPanel.Visible = False
		'
		'TrainingProjectForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(863, 579)
		Me.Name = ResourceStrings.GetString(589863927)
		Me.Text = ResourceStrings.GetString(589863430)
		Me.UrlDocumentation = ResourceStrings.GetString(589863466)
		CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ClientPanel.ResumeLayout(False)
		CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.VideoLinkEdit, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ActionButtonEdit, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.HyperLinkEditItem, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GridView, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GridControl, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LinkButtonEdit, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub

	Friend WithEvents RibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
	Friend WithEvents RibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
	Friend WithEvents ExportExcelItem As DevExpress.XtraBars.BarButtonItem
	Friend WithEvents PrintPreviewItem As DevExpress.XtraBars.BarButtonItem
	Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
	Friend WithEvents GridControl As DevExpress.XtraGrid.GridControl
	Friend WithEvents GridView As DevExpress.XtraGrid.Views.Grid.GridView
	Friend WithEvents SatelliteNameColumn As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents SatelliteCodeColumn As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents TrainingIdColumn As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents ProjectIdColumn As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents LinkColumn As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents HyperLinkEditItem As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
	Friend WithEvents VideoLinkEdit As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
	Friend WithEvents ActionButtonEdit As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
	Friend WithEvents LinkButtonEdit As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
	Friend WithEvents VideoUrlColumn As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents StatusColumn As DevExpress.XtraGrid.Columns.GridColumn
	Friend WithEvents ProgressPanel As DevExpress.XtraWaitForm.ProgressPanel
End Class
