<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SatelliteBrowserForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ActionButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents MainPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents MainPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents SmallImages As DevExpress.Utils.ImageCollection
    Friend WithEvents DataGrid As DevExpress.XtraGrid.GridControl
    Friend WithEvents DataGridView As DevExpress.XtraGrid.Views.Grid.GridView

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SatelliteBrowserForm))
        Me.MainPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.MainPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ActionButton = New DevExpress.XtraBars.BarButtonItem()
        Me.SmallImages = New DevExpress.Utils.ImageCollection(Me.components)
        Me.DataGrid = New DevExpress.XtraGrid.GridControl()
        Me.DataGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImages, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.ActionButton})
        Me.RibbonControl.LargeImages = Me.SmallImages
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.MainPage})
        Me.RibbonControl.Size = New System.Drawing.Size(518, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.DataGrid)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(518, 219)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject(StringLookup.a(1663635786)), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, StringLookup.a(1663635864))
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, StringLookup.a(1663635854))
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, StringLookup.a(1663635888))
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, StringLookup.a(1663635879))
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, StringLookup.a(1663635924))
        '
        'MainPage
        '
        Me.MainPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.MainPageGroup})
        Me.MainPage.Name = StringLookup.a(1663642652)
        Me.MainPage.Text = StringLookup.a(1663642019)
        '
        'MainPageGroup
        '
        Me.MainPageGroup.ItemLinks.Add(Me.ActionButton)
        Me.MainPageGroup.Name = StringLookup.a(1663642638)
        Me.MainPageGroup.Text = StringLookup.a(1663649573)
        '
        'ActionButton
        '
        Me.ActionButton.Caption = StringLookup.a(1663685422)
        Me.ActionButton.Id = 9
        Me.ActionButton.LargeImageIndex = 1
        Me.ActionButton.Name = StringLookup.a(1663690864)
        '
        'SmallImages
        '
        Me.SmallImages.ImageSize = New System.Drawing.Size(32, 32)
        Me.SmallImages.ImageStream = CType(resources.GetObject(StringLookup.a(1663646219)), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImages.Images.SetKeyName(0, StringLookup.a(1663690907))
        Me.SmallImages.Images.SetKeyName(1, StringLookup.a(1663690939))
        '
        'DataGrid
        '
        Me.DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.DataGrid.MainView = Me.DataGridView
        Me.DataGrid.MenuManager = Me.RibbonControl
        Me.DataGrid.Name = StringLookup.a(1663659635)
        Me.DataGrid.Size = New System.Drawing.Size(518, 219)
        Me.DataGrid.TabIndex = 0
        Me.DataGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.DataGridView})
        '
        'DataGridView
        '
        Me.DataGridView.GridControl = Me.DataGrid
        Me.DataGridView.Name = StringLookup.a(1663659620)
        Me.DataGridView.OptionsBehavior.Editable = False
        Me.DataGridView.OptionsBehavior.ReadOnly = True
        '
        'SatelliteBrowserForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(518, 381)
        Me.Name = StringLookup.a(1663690915)
        Me.Text = StringLookup.a(1663690962)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImages, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
