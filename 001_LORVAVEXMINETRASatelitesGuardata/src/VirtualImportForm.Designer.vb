<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VirtualImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VirtualImportForm))
        Me.Splitter3 = New DevExpress.XtraEditors.GroupControl()
        Me.eBookLayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Root = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.geConning_wind = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.geConnin_pg = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.Nuevo = New DevExpress.XtraBars.BarButtonItem()
        Me.Editar = New DevExpress.XtraBars.BarButtonItem()
        Me.Eliminar = New DevExpress.XtraBars.BarButtonItem()
        Me.GeneralImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.GeneralSplashScreenManager = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(SplashForm), True, True)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Splitter3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Splitter3.SuspendLayout()
        CType(Me.eBookLayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.eBookLayoutControl1.SuspendLayout()
        CType(Me.Root, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GeneralImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.Nuevo, Me.Editar, Me.Eliminar})
        Me.RibbonControl.LargeImages = Me.GeneralImageCollection
        Me.RibbonControl.MaxItemId = 12
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.geConning_wind})
        Me.RibbonControl.Size = New System.Drawing.Size(780, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.Splitter3)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(780, 418)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "GenieExplotador.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "q.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "Prosiso.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "croquis_anterior.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "Siesco.png")
        '
        'Splitter3
        '
        Me.Splitter3.Controls.Add(Me.eBookLayoutControl1)
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Splitter3.Location = New System.Drawing.Point(0, 0)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(780, 418)
        Me.Splitter3.TabIndex = 1
        Me.Splitter3.Text = "Clientes"
        '
        'eBookLayoutControl1
        '
        Me.eBookLayoutControl1.Controls.Add(Me.ListView1)
        Me.eBookLayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.eBookLayoutControl1.Location = New System.Drawing.Point(2, 20)
        Me.eBookLayoutControl1.Name = "eBookLayoutControl1"
        Me.eBookLayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(590, 141, 650, 400)
        Me.eBookLayoutControl1.Root = Me.Root
        Me.eBookLayoutControl1.Size = New System.Drawing.Size(776, 396)
        Me.eBookLayoutControl1.TabIndex = 10
        Me.eBookLayoutControl1.Text = "eBookLayoutControl1"
        '
        'ListView1
        '
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HoverSelection = True
        Me.ListView1.LargeImageList = Me.ImageList
        Me.ListView1.Location = New System.Drawing.Point(2, 2)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(772, 392)
        Me.ListView1.TabIndex = 6
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "suspend.ico")
        '
        'Root
        '
        Me.Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.Root.GroupBordersVisible = False
        Me.Root.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1})
        Me.Root.Name = "Root"
        Me.Root.Padding = New DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0)
        Me.Root.Size = New System.Drawing.Size(776, 396)
        Me.Root.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.ListView1
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(776, 396)
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextVisible = False
        '
        'geConning_wind
        '
        Me.geConning_wind.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.geConnin_pg})
        Me.geConning_wind.Name = "geConning_wind"
        Me.geConning_wind.Text = "Mantenimiento"
        '
        'geConnin_pg
        '
        Me.geConnin_pg.ItemLinks.Add(Me.Nuevo)
        Me.geConnin_pg.ItemLinks.Add(Me.Editar)
        Me.geConnin_pg.ItemLinks.Add(Me.Eliminar)
        Me.geConnin_pg.Name = "geConnin_pg"
        Me.geConnin_pg.Text = "Configuracion"
        '
        'Nuevo
        '
        Me.Nuevo.Caption = "Nuevo"
        Me.Nuevo.Id = 9
        Me.Nuevo.ImageOptions.LargeImageIndex = 1
        Me.Nuevo.Name = "Nuevo"
        Me.Nuevo.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'Editar
        '
        Me.Editar.Caption = "Editar"
        Me.Editar.Id = 10
        Me.Editar.ImageOptions.LargeImageIndex = 2
        Me.Editar.Name = "Editar"
        Me.Editar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'Eliminar
        '
        Me.Eliminar.Caption = "Eliminar"
        Me.Eliminar.Id = 11
        Me.Eliminar.ImageOptions.LargeImageIndex = 3
        Me.Eliminar.Name = "Eliminar"
        Me.Eliminar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'GeneralImageCollection
        '
        Me.GeneralImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.GeneralImageCollection.ImageStream = CType(resources.GetObject("GeneralImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralImageCollection.Images.SetKeyName(0, "pos32.png")
        Me.GeneralImageCollection.Images.SetKeyName(1, "addresses_32.png")
        Me.GeneralImageCollection.Images.SetKeyName(2, "yy_edit_32.png")
        Me.GeneralImageCollection.Images.SetKeyName(3, "yy_delete_32.png")
        '
        'GeneralSplashScreenManager
        '
        Me.GeneralSplashScreenManager.ClosingDelay = 500
        '
        'Timer1
        '
        Me.Timer1.Interval = 700
        '
        'VirtualImportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(780, 579)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VirtualImportForm"
        Me.Text = "Configuracion TXT"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Splitter3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Splitter3.ResumeLayout(False)
        CType(Me.eBookLayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.eBookLayoutControl1.ResumeLayout(False)
        CType(Me.Root, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GeneralImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Splitter3 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Nuevo As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Editar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents geConning_wind As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents geConnin_pg As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents GeneralImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents GeneralSplashScreenManager As DevExpress.XtraSplashScreen.SplashScreenManager
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Eliminar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents eBookLayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents Root As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
End Class
