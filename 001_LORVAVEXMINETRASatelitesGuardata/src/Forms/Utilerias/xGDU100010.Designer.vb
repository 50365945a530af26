Namespace Forms.Utilerias
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xGDU100010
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

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xGDU100010))
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ProcessBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LayoutControl2 = New DevExpress.XtraLayout.LayoutControl()
        Me.ProductsGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ProductsGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.TimerTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LoadDatasSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.OriginButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.MonthButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.YearButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ProgressTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl2.SuspendLayout()
        CType(Me.ProductsGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProductsGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TimerTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OriginButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MonthButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.YearButtonEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        '
        '
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.ProcessBarButtonItem})
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(778, 130)
        '
        'RibbonControl.Toolbar
        '
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl2)
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(778, 421)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png")
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Location = New System.Drawing.Point(512, 44)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(8, 8)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(20, 20)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Opciones"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ProcessBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "General"
        '
        'ProcessBarButtonItem
        '
        Me.ProcessBarButtonItem.Caption = "Procesar"
        Me.ProcessBarButtonItem.Id = 9
        Me.ProcessBarButtonItem.ImageOptions.Image = CType(resources.GetObject("ProcessBarButtonItem.ImageOptions.Image"), System.Drawing.Image)
        Me.ProcessBarButtonItem.ImageOptions.LargeImage = CType(resources.GetObject("ProcessBarButtonItem.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.ProcessBarButtonItem.Name = "ProcessBarButtonItem"
        '
        'LayoutControl2
        '
        Me.LayoutControl2.Controls.Add(Me.ProductsGridControl)
        Me.LayoutControl2.Controls.Add(Me.TimerTextEdit)
        Me.LayoutControl2.Controls.Add(Me.LoadDatasSimpleButton)
        Me.LayoutControl2.Controls.Add(Me.OriginButtonEdit)
        Me.LayoutControl2.Controls.Add(Me.MonthButtonEdit)
        Me.LayoutControl2.Controls.Add(Me.YearButtonEdit)
        Me.LayoutControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl2.Name = "LayoutControl2"
        Me.LayoutControl2.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl2.Root = Me.LayoutControlGroup2
        Me.LayoutControl2.Size = New System.Drawing.Size(778, 421)
        Me.LayoutControl2.TabIndex = 1
        Me.LayoutControl2.Text = "LayoutControl2"
        '
        'ProductsGridControl
        '
        Me.ProductsGridControl.Location = New System.Drawing.Point(12, 38)
        Me.ProductsGridControl.MainView = Me.ProductsGridView
        Me.ProductsGridControl.MenuManager = Me.RibbonControl
        Me.ProductsGridControl.Name = "ProductsGridControl"
        Me.ProductsGridControl.Size = New System.Drawing.Size(754, 371)
        Me.ProductsGridControl.TabIndex = 9
        Me.ProductsGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ProductsGridView})
        '
        'ProductsGridView
        '
        Me.ProductsGridView.GridControl = Me.ProductsGridControl
        Me.ProductsGridView.Name = "ProductsGridView"
        Me.ProductsGridView.OptionsView.ShowFooter = True
        Me.ProductsGridView.OptionsView.ShowGroupPanel = False
        Me.ProductsGridView.OptionsView.ShowViewCaption = True
        Me.ProductsGridView.ViewCaption = "Comprobantes"
        '
        'TimerTextEdit
        '
        Me.TimerTextEdit.Location = New System.Drawing.Point(613, 12)
        Me.TimerTextEdit.MenuManager = Me.RibbonControl
        Me.TimerTextEdit.Name = "TimerTextEdit"
        Me.TimerTextEdit.Size = New System.Drawing.Size(153, 20)
        Me.TimerTextEdit.StyleController = Me.LayoutControl2
        Me.TimerTextEdit.TabIndex = 8
        '
        'LoadDatasSimpleButton
        '
        Me.LoadDatasSimpleButton.ImageOptions.Image = Global.LORVAVEX.MINETRA.Satelites.Guardata.My.Resources.Resources.Search
        Me.LoadDatasSimpleButton.Location = New System.Drawing.Point(456, 12)
        Me.LoadDatasSimpleButton.Name = "LoadDatasSimpleButton"
        Me.LoadDatasSimpleButton.Size = New System.Drawing.Size(153, 22)
        Me.LoadDatasSimpleButton.StyleController = Me.LayoutControl2
        Me.LoadDatasSimpleButton.TabIndex = 7
        Me.LoadDatasSimpleButton.Text = "Consultar"
        '
        'OriginButtonEdit
        '
        Me.OriginButtonEdit.Location = New System.Drawing.Point(323, 12)
        Me.OriginButtonEdit.MenuManager = Me.RibbonControl
        Me.OriginButtonEdit.Name = "OriginButtonEdit"
        Me.OriginButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.OriginButtonEdit.Size = New System.Drawing.Size(129, 20)
        Me.OriginButtonEdit.StyleController = Me.LayoutControl2
        Me.OriginButtonEdit.TabIndex = 6
        '
        'MonthButtonEdit
        '
        Me.MonthButtonEdit.Location = New System.Drawing.Point(177, 12)
        Me.MonthButtonEdit.MenuManager = Me.RibbonControl
        Me.MonthButtonEdit.Name = "MonthButtonEdit"
        Me.MonthButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.MonthButtonEdit.Size = New System.Drawing.Size(102, 20)
        Me.MonthButtonEdit.StyleController = Me.LayoutControl2
        Me.MonthButtonEdit.TabIndex = 5
        '
        'YearButtonEdit
        '
        Me.YearButtonEdit.Location = New System.Drawing.Point(39, 12)
        Me.YearButtonEdit.MenuManager = Me.RibbonControl
        Me.YearButtonEdit.Name = "YearButtonEdit"
        Me.YearButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.YearButtonEdit.Size = New System.Drawing.Size(94, 20)
        Me.YearButtonEdit.StyleController = Me.LayoutControl2
        Me.YearButtonEdit.TabIndex = 4
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup2.GroupBordersVisible = False
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2, Me.LayoutControlItem3, Me.LayoutControlItem4, Me.LayoutControlItem5, Me.LayoutControlItem6})
        Me.LayoutControlGroup2.Name = "LayoutControlGroup2"
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(778, 421)
        Me.LayoutControlGroup2.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItem1.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem1.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem1.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem1.Control = Me.YearButtonEdit
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(125, 26)
        Me.LayoutControlItem1.Text = "Año"
        Me.LayoutControlItem1.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(22, 13)
        Me.LayoutControlItem1.TextToControlDistance = 5
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItem2.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem2.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem2.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem2.Control = Me.MonthButtonEdit
        Me.LayoutControlItem2.Location = New System.Drawing.Point(125, 0)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(146, 26)
        Me.LayoutControlItem2.Text = "Mes"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(37, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItem3.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem3.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem3.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem3.Control = Me.OriginButtonEdit
        Me.LayoutControlItem3.Location = New System.Drawing.Point(271, 0)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(173, 26)
        Me.LayoutControlItem3.Text = "Origen"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(37, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.LoadDatasSimpleButton
        Me.LayoutControlItem4.Location = New System.Drawing.Point(444, 0)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(157, 26)
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem4.TextVisible = False
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.TimerTextEdit
        Me.LayoutControlItem5.Location = New System.Drawing.Point(601, 0)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(157, 26)
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextVisible = False
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.ProductsGridControl
        Me.LayoutControlItem6.Location = New System.Drawing.Point(0, 26)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(758, 375)
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextVisible = False
        '
        'ProgressTimer
        '
        Me.ProgressTimer.Interval = 1000
        '
        'xGDU100010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(778, 582)
        Me.Name = "xGDU100010"
        Me.Text = "xGDU100010"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl2.ResumeLayout(False)
        CType(Me.ProductsGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProductsGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TimerTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OriginButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MonthButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.YearButtonEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ProcessBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents LayoutControl2 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents TimerTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LoadDatasSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents OriginButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents MonthButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents YearButtonEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ProductsGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ProductsGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ProgressTimer As System.Windows.Forms.Timer
End Class
End Namespace
