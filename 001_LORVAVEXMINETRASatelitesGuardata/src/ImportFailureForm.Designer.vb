<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ImportFailureForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportFailureForm))
        Me.SetGridControl = New DevExpress.XtraGrid.GridControl()
        Me.SetGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.SetIdColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SetDateColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SetFirstTextColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SetSecondTextColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SetThirdTextColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SetFourthTextColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SetFifthTextColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SetSixthTextColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SetPreviewColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SetRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.SetRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SetDeleteButton = New DevExpress.XtraBars.BarButtonItem()
        Me.SetImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SetGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SetGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SetImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SetDeleteButton})
        Me.RibbonControl.LargeImages = Me.SetImageCollection
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.SetRibbonPage})
        Me.RibbonControl.Size = New System.Drawing.Size(778, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.SetGridControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(778, 421)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "excel_icon[1].png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "sql_icon[1].png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "email_icon[1].png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "power_point_icon[1].png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "xml_icon[1].png")
        '
        'SetGridControl
        '
        Me.SetGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SetGridControl.Location = New System.Drawing.Point(0, 0)
        Me.SetGridControl.MainView = Me.SetGridView
        Me.SetGridControl.MenuManager = Me.RibbonControl
        Me.SetGridControl.Name = "GridControl1"
        Me.SetGridControl.Size = New System.Drawing.Size(778, 421)
        Me.SetGridControl.TabIndex = 0
        Me.SetGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.SetGridView})
        '
        'SetGridView
        '
        Me.SetGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.SetIdColumn, Me.SetDateColumn, Me.SetFirstTextColumn, Me.SetSecondTextColumn, Me.SetThirdTextColumn, Me.SetFourthTextColumn, Me.SetFifthTextColumn, Me.SetSixthTextColumn, Me.SetPreviewColumn})
        Me.SetGridView.GridControl = Me.SetGridControl
        Me.SetGridView.Name = "GridView1"
        Me.SetGridView.OptionsBehavior.Editable = False
        Me.SetGridView.OptionsBehavior.ReadOnly = True
        Me.SetGridView.OptionsPrint.AutoWidth = False
        Me.SetGridView.OptionsSelection.MultiSelect = True
        Me.SetGridView.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
        Me.SetGridView.OptionsSelection.ShowCheckBoxSelectorInGroupRow = DevExpress.Utils.DefaultBoolean.[True]
        Me.SetGridView.OptionsView.BestFitMode = DevExpress.XtraGrid.Views.Grid.GridBestFitMode.Fast
        Me.SetGridView.OptionsView.ColumnAutoWidth = False
        Me.SetGridView.OptionsView.ShowFooter = True
        Me.SetGridView.OptionsView.ShowPreview = True
        Me.SetGridView.PreviewFieldName = "Detail"
        '
        'SetIdColumn
        '
        Me.SetIdColumn.Caption = "Mid"
        Me.SetIdColumn.DisplayFormat.FormatString = "n0"
        Me.SetIdColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.SetIdColumn.FieldName = "Mid"
        Me.SetIdColumn.Name = "GridColumn1"
        Me.SetIdColumn.Visible = True
        Me.SetIdColumn.VisibleIndex = 1
        '
        'SetDateColumn
        '
        Me.SetDateColumn.Caption = "ImportDate"
        Me.SetDateColumn.DisplayFormat.FormatString = "g"
        Me.SetDateColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.SetDateColumn.FieldName = "ImportDate"
        Me.SetDateColumn.Name = "GridColumn2"
        Me.SetDateColumn.Visible = True
        Me.SetDateColumn.VisibleIndex = 2
        '
        'SetFirstTextColumn
        '
        Me.SetFirstTextColumn.Caption = "Mother"
        Me.SetFirstTextColumn.FieldName = "Mother"
        Me.SetFirstTextColumn.Name = "GridColumn3"
        Me.SetFirstTextColumn.Visible = True
        Me.SetFirstTextColumn.VisibleIndex = 3
        '
        'SetSecondTextColumn
        '
        Me.SetSecondTextColumn.Caption = "Serial"
        Me.SetSecondTextColumn.FieldName = "Serial"
        Me.SetSecondTextColumn.Name = "GridColumn4"
        Me.SetSecondTextColumn.Visible = True
        Me.SetSecondTextColumn.VisibleIndex = 4
        '
        'SetThirdTextColumn
        '
        Me.SetThirdTextColumn.Caption = "Description"
        Me.SetThirdTextColumn.FieldName = "Description"
        Me.SetThirdTextColumn.Name = "GridColumn5"
        Me.SetThirdTextColumn.Visible = True
        Me.SetThirdTextColumn.VisibleIndex = 5
        '
        'SetFourthTextColumn
        '
        Me.SetFourthTextColumn.Caption = "Register"
        Me.SetFourthTextColumn.FieldName = "Register"
        Me.SetFourthTextColumn.Name = "GridColumn6"
        Me.SetFourthTextColumn.Visible = True
        Me.SetFourthTextColumn.VisibleIndex = 6
        '
        'SetFifthTextColumn
        '
        Me.SetFifthTextColumn.Caption = "Source"
        Me.SetFifthTextColumn.FieldName = "Source"
        Me.SetFifthTextColumn.Name = "GridColumn7"
        Me.SetFifthTextColumn.Visible = True
        Me.SetFifthTextColumn.VisibleIndex = 7
        '
        'SetSixthTextColumn
        '
        Me.SetSixthTextColumn.Caption = "Year"
        Me.SetSixthTextColumn.FieldName = "Year"
        Me.SetSixthTextColumn.Name = "GridColumn9"
        Me.SetSixthTextColumn.Visible = True
        Me.SetSixthTextColumn.VisibleIndex = 8
        '
        'SetPreviewColumn
        '
        Me.SetPreviewColumn.Caption = "Detail"
        Me.SetPreviewColumn.FieldName = "Detail"
        Me.SetPreviewColumn.Name = "GridColumn8"
        '
        'SetRibbonPage
        '
        Me.SetRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.SetRibbonPageGroup})
        Me.SetRibbonPage.Name = "Accions"
        Me.SetRibbonPage.Text = "Actions"
        '
        'SetRibbonPageGroup
        '
        Me.SetRibbonPageGroup.ItemLinks.Add(Me.SetDeleteButton)
        Me.SetRibbonPageGroup.Name = "Selección"
        Me.SetRibbonPageGroup.Text = "Selection"
        '
        'SetDeleteButton
        '
        Me.SetDeleteButton.Caption = "Delete Rows"
        Me.SetDeleteButton.Id = 9
        Me.SetDeleteButton.ImageOptions.LargeImageIndex = 0
        Me.SetDeleteButton.Name = "BarButtonItem1"
        ToolTipTitleItem1.Text = "Delete Rows"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Deletes Selected Rows from DataBase"
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Delete Rows (Shortcut: Alt + G + D)"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.SetDeleteButton.SuperTip = SuperToolTip1
        '
        'SetImageCollection
        '
        Me.SetImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.SetImageCollection.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SetImageCollection.Images.SetKeyName(0, "Delete_32x32.png")
        '
        'ImportFailureForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(778, 582)
        Me.Name = "General_ImportFail"
        Me.Text = "Failed Imports to DataBase"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SetGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SetGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SetImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private components As System.ComponentModel.IContainer
    Friend WithEvents SetGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents SetGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents SetRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents SetRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents SetDateColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SetFirstTextColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SetSecondTextColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SetThirdTextColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SetFourthTextColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SetFifthTextColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SetSixthTextColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SetPreviewColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SetDeleteButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SetImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents SetIdColumn As DevExpress.XtraGrid.Columns.GridColumn

End Class
