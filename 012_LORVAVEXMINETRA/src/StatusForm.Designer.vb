<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial NotInheritable Class StatusForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents SaveBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents OperationsRibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents OperationsRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents MainLayoutControl As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents OperationTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents XmlnsTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ResponseWebBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents ParametersGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ParametersGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents PropertyGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ValueGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents UrlTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents RootLayoutGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents UrlLayoutItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ParametersLayoutItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents XmlnsLayoutItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents OperationLayoutItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents InvokeButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents OptionCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents CheckLayoutItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents InvokeButtonLayoutItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents DeleteButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents DeleteButtonLayoutItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SpacerEmptySpaceItem As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents ItemsLayoutGroup As DevExpress.XtraLayout.LayoutControlGroup
    'REQUERIDO POR EL DISEÑADOR DE WINDOWS FORMS
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StatusForm))
        Me.MainLayoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.DeleteButton = New DevExpress.XtraEditors.SimpleButton()
        Me.InvokeButton = New DevExpress.XtraEditors.SimpleButton()
        Me.OptionCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.OperationTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.XmlnsTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ParametersGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ParametersGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.PropertyGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ValueGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.UrlTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.RootLayoutGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.UrlLayoutItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.XmlnsLayoutItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CheckLayoutItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ItemsLayoutGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.OperationLayoutItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ParametersLayoutItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SpacerEmptySpaceItem = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.DeleteButtonLayoutItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.InvokeButtonLayoutItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ResponseWebBrowser = New System.Windows.Forms.WebBrowser()
        Me.OperationsRibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.OperationsRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SaveBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainLayoutControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainLayoutControl.SuspendLayout()
        CType(Me.OptionCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OperationTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XmlnsTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ParametersGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ParametersGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UrlTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RootLayoutGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UrlLayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XmlnsLayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckLayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ItemsLayoutGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OperationLayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ParametersLayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpacerEmptySpaceItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DeleteButtonLayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InvokeButtonLayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SaveBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.OperationsRibbonPage})
        Me.RibbonControl.Size = New System.Drawing.Size(530, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.MainLayoutControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(530, 318)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "address_book_32.gif")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "shopping_cart_32.gif")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "download_32.gif")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "black_32.gif")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "exchange_32.gif")
        '
        'MainLayoutControl
        '
        Me.MainLayoutControl.Controls.Add(Me.DeleteButton)
        Me.MainLayoutControl.Controls.Add(Me.InvokeButton)
        Me.MainLayoutControl.Controls.Add(Me.OptionCheckEdit)
        Me.MainLayoutControl.Controls.Add(Me.OperationTextEdit)
        Me.MainLayoutControl.Controls.Add(Me.XmlnsTextEdit)
        Me.MainLayoutControl.Controls.Add(Me.ParametersGridControl)
        Me.MainLayoutControl.Controls.Add(Me.UrlTextEdit)
        Me.MainLayoutControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainLayoutControl.Location = New System.Drawing.Point(0, 0)
        Me.MainLayoutControl.Name = "_"
        Me.MainLayoutControl.OptionsView.UseDefaultDragAndDropRendering = False
        Me.MainLayoutControl.Root = Me.RootLayoutGroup
        Me.MainLayoutControl.Size = New System.Drawing.Size(530, 318)
        Me.MainLayoutControl.TabIndex = 0
        Me.MainLayoutControl.Text = "_"
        '
        'DeleteButton
        '
        Me.DeleteButton.Location = New System.Drawing.Point(400, 137)
        Me.DeleteButton.Name = "s"
        Me.DeleteButton.Size = New System.Drawing.Size(106, 22)
        Me.DeleteButton.StyleController = Me.MainLayoutControl
        Me.DeleteButton.TabIndex = 12
        Me.DeleteButton.Text = "Agregar Parámetro"
        '
        'InvokeButton
        '
        Me.InvokeButton.ImageOptions.Image = ImageResources._117_PreviousVersions_16x16_72
        Me.InvokeButton.Location = New System.Drawing.Point(400, 272)
        Me.InvokeButton.Name = "w"
        Me.InvokeButton.Size = New System.Drawing.Size(106, 22)
        Me.InvokeButton.StyleController = Me.MainLayoutControl
        Me.InvokeButton.TabIndex = 11
        Me.InvokeButton.Text = "_"
        '
        'OptionCheckEdit
        '
        Me.OptionCheckEdit.Location = New System.Drawing.Point(12, 60)
        Me.OptionCheckEdit.MenuManager = Me.RibbonControl
        Me.OptionCheckEdit.Name = "t"
        Me.OptionCheckEdit.Properties.Caption = "Devolver XML"
        Me.OptionCheckEdit.Size = New System.Drawing.Size(506, 19)
        Me.OptionCheckEdit.StyleController = Me.MainLayoutControl
        Me.OptionCheckEdit.TabIndex = 10
        '
        'OperationTextEdit
        '
        Me.OperationTextEdit.Location = New System.Drawing.Point(67, 113)
        Me.OperationTextEdit.MenuManager = Me.RibbonControl
        Me.OperationTextEdit.Name = "g"
        Me.OperationTextEdit.Size = New System.Drawing.Size(439, 20)
        Me.OperationTextEdit.StyleController = Me.MainLayoutControl
        Me.OperationTextEdit.TabIndex = 9
        '
        'XmlnsTextEdit
        '
        Me.XmlnsTextEdit.Location = New System.Drawing.Point(55, 36)
        Me.XmlnsTextEdit.MenuManager = Me.RibbonControl
        Me.XmlnsTextEdit.Name = "m"
        Me.XmlnsTextEdit.Properties.NullValuePrompt = "http://<Nombre-PAC>.com.mx/{Grupo}/{Producto}_timbrado.svc?wsdl"
        Me.XmlnsTextEdit.Properties.NullValuePromptShowForEmptyValue = True
        Me.XmlnsTextEdit.Size = New System.Drawing.Size(463, 20)
        Me.XmlnsTextEdit.StyleController = Me.MainLayoutControl
        Me.XmlnsTextEdit.TabIndex = 8
        '
        'ParametersGridControl
        '
        Me.ParametersGridControl.Location = New System.Drawing.Point(24, 137)
        Me.ParametersGridControl.MainView = Me.ParametersGridView
        Me.ParametersGridControl.MenuManager = Me.RibbonControl
        Me.ParametersGridControl.Name = "i"
        Me.ParametersGridControl.Size = New System.Drawing.Size(372, 157)
        Me.ParametersGridControl.TabIndex = 6
        Me.ParametersGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ParametersGridView})
        '
        'ParametersGridView
        '
        Me.ParametersGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.PropertyGridColumn, Me.ValueGridColumn})
        Me.ParametersGridView.GridControl = Me.ParametersGridControl
        Me.ParametersGridView.Name = "gv"
        Me.ParametersGridView.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[True]
        Me.ParametersGridView.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[True]
        Me.ParametersGridView.OptionsCustomization.AllowGroup = False
        Me.ParametersGridView.OptionsSelection.CheckBoxSelectorColumnWidth = 30
        Me.ParametersGridView.OptionsSelection.MultiSelect = True
        Me.ParametersGridView.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
        Me.ParametersGridView.OptionsView.NewItemRowPosition = DevExpress.XtraGrid.Views.Grid.NewItemRowPosition.Bottom
        Me.ParametersGridView.OptionsView.ShowGroupPanel = False
        '
        'PropertyGridColumn
        '
        Me.PropertyGridColumn.Caption = "Propiedad"
        Me.PropertyGridColumn.FieldName = "Propiedad"
        Me.PropertyGridColumn.Name = "cl_ClaveSAT"
        Me.PropertyGridColumn.Visible = True
        Me.PropertyGridColumn.VisibleIndex = 1
        '
        'ValueGridColumn
        '
        Me.ValueGridColumn.Caption = "Valor"
        Me.ValueGridColumn.FieldName = "Valor"
        Me.ValueGridColumn.Name = "cl_Descripcion"
        Me.ValueGridColumn.Visible = True
        Me.ValueGridColumn.VisibleIndex = 2
        '
        'UrlTextEdit
        '
        Me.UrlTextEdit.Location = New System.Drawing.Point(55, 12)
        Me.UrlTextEdit.MenuManager = Me.RibbonControl
        Me.UrlTextEdit.Name = "e"
        Me.UrlTextEdit.Size = New System.Drawing.Size(463, 20)
        Me.UrlTextEdit.StyleController = Me.MainLayoutControl
        Me.UrlTextEdit.TabIndex = 4
        '
        'RootLayoutGroup
        '
        Me.RootLayoutGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.RootLayoutGroup.GroupBordersVisible = False
        Me.RootLayoutGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.UrlLayoutItem, Me.XmlnsLayoutItem, Me.CheckLayoutItem, Me.ItemsLayoutGroup})
        Me.RootLayoutGroup.Name = "Root"
        Me.RootLayoutGroup.Size = New System.Drawing.Size(530, 318)
        Me.RootLayoutGroup.TextVisible = False
        '
        'UrlLayoutItem
        '
        Me.UrlLayoutItem.Control = Me.UrlTextEdit
        Me.UrlLayoutItem.Location = New System.Drawing.Point(0, 0)
        Me.UrlLayoutItem.Name = "layoutControlItem2"
        Me.UrlLayoutItem.Size = New System.Drawing.Size(510, 24)
        Me.UrlLayoutItem.Text = "Clave:"
        Me.UrlLayoutItem.TextSize = New System.Drawing.Size(40, 13)
        '
        'XmlnsLayoutItem
        '
        Me.XmlnsLayoutItem.Control = Me.XmlnsTextEdit
        Me.XmlnsLayoutItem.Location = New System.Drawing.Point(0, 24)
        Me.XmlnsLayoutItem.Name = "layoutControlItem1"
        Me.XmlnsLayoutItem.Size = New System.Drawing.Size(510, 24)
        Me.XmlnsLayoutItem.Text = "URL:"
        Me.XmlnsLayoutItem.TextSize = New System.Drawing.Size(40, 13)
        Me.XmlnsLayoutItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'CheckLayoutItem
        '
        Me.CheckLayoutItem.Control = Me.OptionCheckEdit
        Me.CheckLayoutItem.Location = New System.Drawing.Point(0, 48)
        Me.CheckLayoutItem.Name = "o"
        Me.CheckLayoutItem.Size = New System.Drawing.Size(510, 23)
        Me.CheckLayoutItem.TextSize = New System.Drawing.Size(0, 0)
        Me.CheckLayoutItem.TextVisible = False
        Me.CheckLayoutItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'ItemsLayoutGroup
        '
        Me.ItemsLayoutGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.OperationLayoutItem, Me.ParametersLayoutItem, Me.SpacerEmptySpaceItem, Me.DeleteButtonLayoutItem, Me.InvokeButtonLayoutItem})
        Me.ItemsLayoutGroup.Location = New System.Drawing.Point(0, 71)
        Me.ItemsLayoutGroup.Name = "Configuraciones"
        Me.ItemsLayoutGroup.Size = New System.Drawing.Size(510, 227)
        Me.ItemsLayoutGroup.Text = "Configuraciones"
        '
        'OperationLayoutItem
        '
        Me.OperationLayoutItem.Control = Me.OperationTextEdit
        Me.OperationLayoutItem.Location = New System.Drawing.Point(0, 0)
        Me.OperationLayoutItem.Name = "r"
        Me.OperationLayoutItem.Size = New System.Drawing.Size(486, 24)
        Me.OperationLayoutItem.Text = "XML"
        Me.OperationLayoutItem.TextSize = New System.Drawing.Size(40, 13)
        '
        'ParametersLayoutItem
        '
        Me.ParametersLayoutItem.Control = Me.ParametersGridControl
        Me.ParametersLayoutItem.Location = New System.Drawing.Point(0, 24)
        Me.ParametersLayoutItem.Name = "p"
        Me.ParametersLayoutItem.Size = New System.Drawing.Size(376, 161)
        Me.ParametersLayoutItem.TextSize = New System.Drawing.Size(0, 0)
        Me.ParametersLayoutItem.TextVisible = False
        '
        'SpacerEmptySpaceItem
        '
        Me.SpacerEmptySpaceItem.AllowHotTrack = False
        Me.SpacerEmptySpaceItem.Location = New System.Drawing.Point(376, 50)
        Me.SpacerEmptySpaceItem.Name = "r"
        Me.SpacerEmptySpaceItem.Size = New System.Drawing.Size(110, 109)
        Me.SpacerEmptySpaceItem.TextSize = New System.Drawing.Size(0, 0)
        '
        'DeleteButtonLayoutItem
        '
        Me.DeleteButtonLayoutItem.Control = Me.DeleteButton
        Me.DeleteButtonLayoutItem.Location = New System.Drawing.Point(376, 24)
        Me.DeleteButtonLayoutItem.Name = "q"
        Me.DeleteButtonLayoutItem.Size = New System.Drawing.Size(110, 26)
        Me.DeleteButtonLayoutItem.TextSize = New System.Drawing.Size(0, 0)
        Me.DeleteButtonLayoutItem.TextVisible = False
        '
        'InvokeButtonLayoutItem
        '
        Me.InvokeButtonLayoutItem.Control = Me.InvokeButton
        Me.InvokeButtonLayoutItem.Location = New System.Drawing.Point(376, 159)
        Me.InvokeButtonLayoutItem.Name = "t"
        Me.InvokeButtonLayoutItem.Size = New System.Drawing.Size(110, 26)
        Me.InvokeButtonLayoutItem.TextSize = New System.Drawing.Size(0, 0)
        Me.InvokeButtonLayoutItem.TextVisible = False
        '
        'ResponseWebBrowser
        '
        Me.ResponseWebBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResponseWebBrowser.Location = New System.Drawing.Point(2, 20)
        Me.ResponseWebBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.ResponseWebBrowser.Name = "h"
        Me.ResponseWebBrowser.Size = New System.Drawing.Size(382, 78)
        Me.ResponseWebBrowser.TabIndex = 5
        '
        'OperationsRibbonPage
        '
        Me.OperationsRibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.OperationsRibbonPageGroup})
        Me.OperationsRibbonPage.Name = "pgExpediente"
        Me.OperationsRibbonPage.Text = "Operaciones con Expedientes"
        '
        'OperationsRibbonPageGroup
        '
        Me.OperationsRibbonPageGroup.ItemLinks.Add(Me.SaveBarButtonItem)
        Me.OperationsRibbonPageGroup.Name = "rpgOperaciones"
        Me.OperationsRibbonPageGroup.Text = "Operaciones"
        '
        'SaveBarButtonItem
        '
        Me.SaveBarButtonItem.Caption = "Guardar"
        Me.SaveBarButtonItem.Id = 9
        Me.SaveBarButtonItem.ImageOptions.LargeImageIndex = 0
        Me.SaveBarButtonItem.Name = "bbiSave"
        ToolTipTitleItem1.Text = "Guardar"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Guarda la configuración"
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Presione Ctrl+G"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.SaveBarButtonItem.SuperTip = SuperToolTip1
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("z.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "save_32.gif")
        '
        'StatusForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(530, 479)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Wjz"
        Me.Text = "Configurador de Timbrado (Web Service)"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainLayoutControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainLayoutControl.ResumeLayout(False)
        CType(Me.OptionCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OperationTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XmlnsTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ParametersGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ParametersGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UrlTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RootLayoutGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UrlLayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XmlnsLayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckLayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ItemsLayoutGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OperationLayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ParametersLayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpacerEmptySpaceItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DeleteButtonLayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InvokeButtonLayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
