<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GroupingEditForm2
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GroupingEditForm2))
        Me.MainPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.PageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SaveItem = New DevExpress.XtraBars.BarButtonItem()
        Me.OpenDialogItem = New DevExpress.XtraBars.BarButtonItem()
        Me.SmallImages = New DevExpress.Utils.ImageCollection(Me.components)
        Me.LayoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.DocumentTypeLookUp = New DevExpress.XtraEditors.LookUpEdit()
        Me.OriginLookUp = New DevExpress.XtraEditors.LookUpEdit()
        Me.GroupingLookUp = New DevExpress.XtraEditors.LookUpEdit()
        Me.RootGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.GroupingItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.OriginItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.DocumentTypeItem = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImages, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl.SuspendLayout()
        CType(Me.DocumentTypeLookUp.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OriginLookUp.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupingLookUp.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RootGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupingItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OriginItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DocumentTypeItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SaveItem, Me.OpenDialogItem})
        Me.RibbonControl.LargeImages = Me.SmallImages
        Me.RibbonControl.MaxItemId = 11
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.MainPage})
        Me.RibbonControl.Size = New System.Drawing.Size(780, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(780, 417)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "Same_New_SmallIco.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "Save_SmallIco.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "Find_SmallIco.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Edit_SmallIco.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "Delete_SmallIco.ico")
        '
        'MainPage
        '
        Me.MainPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.PageGroup})
        Me.MainPage.Name = "MainPage"
        Me.MainPage.Text = "Acciones"
        '
        'PageGroup
        '
        Me.PageGroup.ItemLinks.Add(Me.SaveItem)
        Me.PageGroup.ItemLinks.Add(Me.OpenDialogItem)
        Me.PageGroup.Name = "PageGroup"
        Me.PageGroup.Text = "Reg&istro"
        '
        'SaveItem
        '
        Me.SaveItem.Caption = "Guardar"
        Me.SaveItem.Id = 9
        Me.SaveItem.LargeImageIndex = 0
        Me.SaveItem.Name = "SaveItem"
        '
        'OpenDialogItem
        '
        Me.OpenDialogItem.Caption = "Cancelar"
        Me.OpenDialogItem.Id = 10
        Me.OpenDialogItem.LargeImageIndex = 1
        Me.OpenDialogItem.Name = "OpenDialogItem"
        '
        'SmallImages
        '
        Me.SmallImages.ImageSize = New System.Drawing.Size(32, 32)
        Me.SmallImages.ImageStream = CType(resources.GetObject("ImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImages.Images.SetKeyName(0, "Function_LargeIco.ico")
        Me.SmallImages.Images.SetKeyName(1, "0055_Funnel_32.png")
        '
        'LayoutControl
        '
        Me.LayoutControl.Controls.Add(Me.DocumentTypeLookUp)
        Me.LayoutControl.Controls.Add(Me.OriginLookUp)
        Me.LayoutControl.Controls.Add(Me.GroupingLookUp)
        Me.LayoutControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl.Name = "LayoutControl1"
        Me.LayoutControl.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl.Root = Me.RootGroup
        Me.LayoutControl.Size = New System.Drawing.Size(780, 417)
        Me.LayoutControl.TabIndex = 0
        Me.LayoutControl.Text = "LayoutControl1"
        '
        'DocumentTypeLookUp
        '
        Me.DocumentTypeLookUp.Location = New System.Drawing.Point(108, 36)
        Me.DocumentTypeLookUp.MenuManager = Me.RibbonControl
        Me.DocumentTypeLookUp.Name = "TipoComprobanteLookUpEdit"
        Me.DocumentTypeLookUp.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DocumentTypeLookUp.Properties.NullText = "Selecciona un elemento..."
        Me.DocumentTypeLookUp.Properties.ReadOnly = True
        Me.DocumentTypeLookUp.Size = New System.Drawing.Size(660, 20)
        Me.DocumentTypeLookUp.StyleController = Me.LayoutControl
        Me.DocumentTypeLookUp.TabIndex = 6
        '
        'OriginLookUp
        '
        Me.OriginLookUp.Location = New System.Drawing.Point(108, 12)
        Me.OriginLookUp.MenuManager = Me.RibbonControl
        Me.OriginLookUp.Name = "Origen"
        Me.OriginLookUp.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.OriginLookUp.Properties.NullText = "Selecciona un elemento..."
        Me.OriginLookUp.Properties.ReadOnly = True
        Me.OriginLookUp.Size = New System.Drawing.Size(660, 20)
        Me.OriginLookUp.StyleController = Me.LayoutControl
        Me.OriginLookUp.TabIndex = 5
        '
        'GroupingLookUp
        '
        Me.GroupingLookUp.Location = New System.Drawing.Point(108, 60)
        Me.GroupingLookUp.MenuManager = Me.RibbonControl
        Me.GroupingLookUp.Name = "AgrupacKeyLookUpEdit"
        Me.GroupingLookUp.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.GroupingLookUp.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("Descripcion", "Descripcion")})
        Me.GroupingLookUp.Properties.NullText = "Selecciona un elemento..."
        Me.GroupingLookUp.Size = New System.Drawing.Size(660, 20)
        Me.GroupingLookUp.StyleController = Me.LayoutControl
        Me.GroupingLookUp.TabIndex = 4
        '
        'RootGroup
        '
        Me.RootGroup.CustomizationFormText = "LayoutControlGroup1"
        Me.RootGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.RootGroup.GroupBordersVisible = False
        Me.RootGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.GroupingItem, Me.OriginItem, Me.DocumentTypeItem})
        Me.RootGroup.Location = New System.Drawing.Point(0, 0)
        Me.RootGroup.Name = "LayoutControlGroup1"
        Me.RootGroup.Size = New System.Drawing.Size(780, 417)
        Me.RootGroup.Text = "LayoutControlGroup1"
        Me.RootGroup.TextVisible = False
        '
        'GroupingItem
        '
        Me.GroupingItem.Control = Me.GroupingLookUp
        Me.GroupingItem.CustomizationFormText = "Tipo:"
        Me.GroupingItem.Location = New System.Drawing.Point(0, 48)
        Me.GroupingItem.Name = "AgrupacKeyLookUpEditLayoutControlItem"
        Me.GroupingItem.Size = New System.Drawing.Size(760, 349)
        Me.GroupingItem.Text = "Grupo:"
        Me.GroupingItem.TextSize = New System.Drawing.Size(92, 13)
        '
        'OriginItem
        '
        Me.OriginItem.Control = Me.OriginLookUp
        Me.OriginItem.CustomizationFormText = "Categoría:"
        Me.OriginItem.Location = New System.Drawing.Point(0, 0)
        Me.OriginItem.Name = "OrigenLayoutControlItem"
        Me.OriginItem.Size = New System.Drawing.Size(760, 24)
        Me.OriginItem.Text = "Categoría:"
        Me.OriginItem.TextSize = New System.Drawing.Size(92, 13)
        '
        'DocumentTypeItem
        '
        Me.DocumentTypeItem.Control = Me.DocumentTypeLookUp
        Me.DocumentTypeItem.CustomizationFormText = "Tipo:"
        Me.DocumentTypeItem.Location = New System.Drawing.Point(0, 24)
        Me.DocumentTypeItem.Name = "TipoComprobanteLookUpEditLayoutControlItem"
        Me.DocumentTypeItem.Size = New System.Drawing.Size(760, 24)
        Me.DocumentTypeItem.Text = "Tipo:"
        Me.DocumentTypeItem.TextSize = New System.Drawing.Size(92, 13)
        '
        'GroupingEditForm2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(780, 579)
        Me.Name = "ga"
        Me.Text = "Detalle Agrupaciones [Mover]"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImages, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl.ResumeLayout(False)
        CType(Me.DocumentTypeLookUp.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OriginLookUp.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupingLookUp.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RootGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupingItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OriginItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DocumentTypeItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SaveItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents MainPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents PageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents SmallImages As DevExpress.Utils.ImageCollection
    Friend WithEvents LayoutControl As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents RootGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents DocumentTypeLookUp As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents OriginLookUp As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents GroupingLookUp As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents GroupingItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents OriginItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents DocumentTypeItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents OpenDialogItem As DevExpress.XtraBars.BarButtonItem
End Class
