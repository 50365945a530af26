Partial Public NotInheritable Class CancellationConfigForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent() Handles MyBase.Load
        Me._components = New System.ComponentModel.Container()
        Dim resources As New ComponentModel.ComponentResourceManager(GetType(CancellationConfigForm))
        Dim SuperToolTip1 As New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem4 As New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem6 As New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem8 As New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem10 As New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem11 As New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem6 As New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem12 As New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem13 As New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem14 As New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem15 As New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem8 As New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem16 As New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip9 As New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem17 As New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem9 As New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem18 As New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip10 As New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem19 As New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem10 As New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem20 As New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip11 As New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem21 As New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem11 As New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem22 As New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip12 As New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem23 As New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem12 As New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem24 As New DevExpress.Utils.ToolTipTitleItem()
        Me.ColumnaMail = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.repositoryItemTimeEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemTimeEdit()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.label24 = New System.Windows.Forms.Label()
        Me.label22 = New System.Windows.Forms.Label()
        Me.spinEditMBClientes = New DevExpress.XtraEditors.SpinEdit()
        Me.spinEdit1 = New DevExpress.XtraEditors.SpinEdit()
        Me.ComboBoxEdit1 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.CheckEdit3 = New DevExpress.XtraEditors.CheckEdit()
        Me.CheckEdit2 = New DevExpress.XtraEditors.CheckEdit()
        Me.spinEdit2 = New DevExpress.XtraEditors.SpinEdit()
        Me.spinEdit5 = New DevExpress.XtraEditors.SpinEdit()
        Me.SimpleButton2 = New DevExpress.XtraEditors.SimpleButton()
        Me.TimeEdit4 = New DevExpress.XtraEditors.TimeEdit()
        Me.GridControl6 = New DevExpress.XtraGrid.GridControl()
        Me.GridView8 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.CheckEdit1 = New DevExpress.XtraEditors.CheckEdit()
        Me.spinEdit3 = New DevExpress.XtraEditors.SpinEdit()
        Me.spinEdit4 = New DevExpress.XtraEditors.SpinEdit()
        Me.GrupoOpciones = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem8 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem9 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem10 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem11 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem12 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem13 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem14 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SimpleLabelItem3 = New DevExpress.XtraLayout.SimpleLabelItem()
        Me.LayoutControlItem15 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem16 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem17 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SimpleSeparator1 = New DevExpress.XtraLayout.SimpleSeparator()
        Me.LayoutControlItem18 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem19 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem20 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem21 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem22 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.XtraTabControl1 = New DevExpress.XtraTab.XtraTabControl()
        Me.TPGeneral = New DevExpress.XtraTab.XtraTabPage()
        Me.TPDetalles = New DevExpress.XtraTab.XtraTabPage()
        Me.SplitContainerControl1 = New DevExpress.XtraEditors.SplitContainerControl()
        Me.LayoutControlDetalles = New DevExpress.XtraLayout.LayoutControl()
        Me.cmdEditaDetalle = New DevExpress.XtraEditors.SimpleButton()
        Me.TBBuscaClienteANadirDetalles = New DevExpress.XtraEditors.TextEdit()
        Me.simpleButton8 = New DevExpress.XtraEditors.SimpleButton()
        Me.btnAnadirDetalle = New DevExpress.XtraEditors.SimpleButton()
        Me.FilasDetalles = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.ColumnaEMailsIncluidosEMails = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColumnaEMailsIncluidosClientes = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.repositoryItemLookUpEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.repositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.LayoutControlDetallesGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem23 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem24 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem25 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem27 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem28 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlFiltros = New DevExpress.XtraLayout.LayoutControl()
        Me.cmdFiltraDetalles = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdLimpiaFiltro = New DevExpress.XtraEditors.SimpleButton()
        Me.cboTipoFiltro = New DevExpress.XtraEditors.LookUpEdit()
        Me.TxtColumnaFiltro = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem26 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.SimpleLabelItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SimpleLabelItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SimpleLabelItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SimpleLabelItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me._components)
        Me.ComboBoxEdit2 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.SimpleLabelItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.repositoryItemTimeEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.spinEditMBClientes.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spinEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spinEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spinEdit5.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TimeEdit4.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spinEdit3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spinEdit4.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrupoOpciones, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleLabelItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem15, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem16, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem17, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleSeparator1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem18, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem19, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem20, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem21, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem22, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabControl1.SuspendLayout()
        Me.TPGeneral.SuspendLayout()
        Me.TPDetalles.SuspendLayout()
        CType(Me.SplitContainerControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerControl1.SuspendLayout()
        CType(Me.LayoutControlDetalles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControlDetalles.SuspendLayout()
        CType(Me.TBBuscaClienteANadirDetalles.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FilasDetalles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.repositoryItemLookUpEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.repositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlDetallesGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem23, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem24, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem25, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem27, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem28, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlFiltros, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControlFiltros.SuspendLayout()
        CType(Me.cboTipoFiltro.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TxtColumnaFiltro.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem26, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleLabelItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleLabelItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleLabelItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleLabelItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleLabelItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonImageOptions.Image = CType(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image"), System.Drawing.Image)
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.RibbonItem1})
        Me.RibbonControl.LargeImages = Me.ImageCollection1
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        '
        '
        '
        Me.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.RibbonControl.SearchEditItem.EditWidth = 150
        Me.RibbonControl.SearchEditItem.Id = -5000
        Me.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        Me.RibbonControl.Size = New System.Drawing.Size(431, 141)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.XtraTabControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 141)
        Me.ClientPanel.Size = New System.Drawing.Size(431, 434)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        '
        'ColumnaMail
        '
        Me.ColumnaMail.Caption = "Categorías"
        Me.ColumnaMail.ColumnEdit = Me.repositoryItemTimeEdit2
        Me.ColumnaMail.FieldName = "EMail"
        Me.ColumnaMail.FilterMode = DevExpress.XtraGrid.ColumnFilterMode.DisplayText
        Me.ColumnaMail.Name = "Fecha"
        Me.ColumnaMail.OptionsFilter.AllowAutoFilter = False
        Me.ColumnaMail.OptionsFilter.AllowFilter = False
        Me.ColumnaMail.SortMode = DevExpress.XtraGrid.ColumnSortMode.Value
        Me.ColumnaMail.Visible = True
        Me.ColumnaMail.VisibleIndex = 1
        Me.ColumnaMail.Width = 282
        '
        'repositoryItemTimeEdit2
        '
        Me.repositoryItemTimeEdit2.AppearanceFocused.ForeColor = System.Drawing.Color.Black
        Me.repositoryItemTimeEdit2.AppearanceFocused.Options.UseForeColor = True
        Me.repositoryItemTimeEdit2.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.repositoryItemTimeEdit2.DisplayFormat.FormatString = "dd/MM/yyyy"
        Me.repositoryItemTimeEdit2.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.repositoryItemTimeEdit2.Mask.EditMask = "dd/MM/yyyy"
        Me.repositoryItemTimeEdit2.Name = "repositoryItemTimeEdit2"
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "RibbonPage1"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.RibbonItem1)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Generar"
        '
        'RibbonItem1
        '
        Me.RibbonItem1.Caption = "Generar EMail's"
        Me.RibbonItem1.Id = 9
        Me.RibbonItem1.ImageOptions.LargeImageIndex = 0
        Me.RibbonItem1.Name = "RibbonItem1"
        Me.RibbonItem1.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.ComboBoxEdit2)
        Me.LayoutControl1.Controls.Add(Me.label24)
        Me.LayoutControl1.Controls.Add(Me.label22)
        Me.LayoutControl1.Controls.Add(Me.spinEditMBClientes)
        Me.LayoutControl1.Controls.Add(Me.spinEdit1)
        Me.LayoutControl1.Controls.Add(Me.ComboBoxEdit1)
        Me.LayoutControl1.Controls.Add(Me.CheckEdit3)
        Me.LayoutControl1.Controls.Add(Me.CheckEdit2)
        Me.LayoutControl1.Controls.Add(Me.spinEdit2)
        Me.LayoutControl1.Controls.Add(Me.spinEdit5)
        Me.LayoutControl1.Controls.Add(Me.SimpleButton2)
        Me.LayoutControl1.Controls.Add(Me.TimeEdit4)
        Me.LayoutControl1.Controls.Add(Me.GridControl6)
        Me.LayoutControl1.Controls.Add(Me.SimpleButton1)
        Me.LayoutControl1.Controls.Add(Me.CheckEdit1)
        Me.LayoutControl1.Controls.Add(Me.spinEdit3)
        Me.LayoutControl1.Controls.Add(Me.spinEdit4)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(716, 160, 650, 400)
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.GrupoOpciones
        Me.LayoutControl1.Size = New System.Drawing.Size(429, 409)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'label24
        '
        Me.label24.Location = New System.Drawing.Point(268, 281)
        Me.label24.Name = "label24"
        Me.label24.Size = New System.Drawing.Size(139, 20)
        Me.label24.TabIndex = 25
        Me.label24.Text = "Mb Clientes en RAM"
        Me.label24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'label22
        '
        Me.label22.Location = New System.Drawing.Point(339, 257)
        Me.label22.Name = "label22"
        Me.label22.Size = New System.Drawing.Size(68, 20)
        Me.label22.TabIndex = 24
        Me.label22.Text = "kb  de  RAM"
        Me.label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'spinEditMBClientes
        '
        Me.spinEditMBClientes.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.spinEditMBClientes.Location = New System.Drawing.Point(214, 281)
        Me.spinEditMBClientes.MenuManager = Me.RibbonControl
        Me.spinEditMBClientes.Name = "spinEditMBClientes"
        Me.spinEditMBClientes.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spinEditMBClientes.Properties.IsFloatValue = False
        Me.spinEditMBClientes.Properties.Mask.EditMask = "N00"
        Me.spinEditMBClientes.Properties.MaxValue = New Decimal(New Integer() {72, 0, 0, 0})
        Me.spinEditMBClientes.Size = New System.Drawing.Size(50, 20)
        Me.spinEditMBClientes.StyleController = Me.LayoutControl1
        Me.spinEditMBClientes.TabIndex = 23
        '
        'spinEdit1
        '
        Me.spinEdit1.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.spinEdit1.Location = New System.Drawing.Point(214, 257)
        Me.spinEdit1.MenuManager = Me.RibbonControl
        Me.spinEdit1.Name = "spinEdit1"
        Me.spinEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spinEdit1.Properties.IsFloatValue = False
        Me.spinEdit1.Properties.Mask.EditMask = "N00"
        Me.spinEdit1.Properties.MaxValue = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.spinEdit1.Size = New System.Drawing.Size(50, 20)
        Me.spinEdit1.StyleController = Me.LayoutControl1
        Me.spinEdit1.TabIndex = 22
        '
        'ComboBoxEdit1
        '
        Me.ComboBoxEdit1.Location = New System.Drawing.Point(214, 377)
        Me.ComboBoxEdit1.MenuManager = Me.RibbonControl
        Me.ComboBoxEdit1.Name = "ComboBoxEdit1"
        Me.ComboBoxEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit1.Properties.Items.AddRange(New Object() {"10 MB", "20 MB", "30 MB"})
        Me.ComboBoxEdit1.Size = New System.Drawing.Size(193, 20)
        Me.ComboBoxEdit1.StyleController = Me.LayoutControl1
        Me.ComboBoxEdit1.TabIndex = 21
        Me.ComboBoxEdit1.ToolTip = "Determina el tamaño maximo de las tablas que se utilizan"
        '
        'CheckEdit3
        '
        Me.CheckEdit3.Location = New System.Drawing.Point(22, 329)
        Me.CheckEdit3.MenuManager = Me.RibbonControl
        Me.CheckEdit3.Name = "CheckEdit3"
        Me.CheckEdit3.Properties.Caption = "*** Para posterior implementación."
        Me.CheckEdit3.Size = New System.Drawing.Size(385, 20)
        Me.CheckEdit3.StyleController = Me.LayoutControl1
        ToolTipTitleItem1.Text = "*** Para posterior implementación."
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = ""
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "En caso de no cargar los resultados en Memoria la carga de los datos serán a peti" & _
    "ción del usuario."
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.CheckEdit3.SuperTip = SuperToolTip1
        Me.CheckEdit3.TabIndex = 20
        '
        'CheckEdit2
        '
        Me.CheckEdit2.Location = New System.Drawing.Point(22, 353)
        Me.CheckEdit2.MenuManager = Me.RibbonControl
        Me.CheckEdit2.Name = "CheckEdit2"
        Me.CheckEdit2.Properties.Caption = "*** Para posterior implementación."
        Me.CheckEdit2.Size = New System.Drawing.Size(385, 20)
        Me.CheckEdit2.StyleController = Me.LayoutControl1
        ToolTipTitleItem3.Text = "*** Para posterior implementación."
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = ""
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "En caso de no cargar los resultados en Memoria la carga de los datos serán a peti" & _
    "ción del usuario."
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.CheckEdit2.SuperTip = SuperToolTip2
        Me.CheckEdit2.TabIndex = 19
        '
        'spinEdit2
        '
        Me.spinEdit2.EditValue = New Decimal(New Integer() {24, 0, 0, 0})
        Me.spinEdit2.Location = New System.Drawing.Point(214, 150)
        Me.spinEdit2.MenuManager = Me.RibbonControl
        Me.spinEdit2.Name = "spinEdit2"
        Me.spinEdit2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spinEdit2.Properties.IsFloatValue = False
        Me.spinEdit2.Properties.Mask.EditMask = "N00"
        Me.spinEdit2.Properties.MaxValue = New Decimal(New Integer() {168, 0, 0, 0})
        Me.spinEdit2.Size = New System.Drawing.Size(50, 20)
        Me.spinEdit2.StyleController = Me.LayoutControl1
        ToolTipTitleItem5.Text = "Horas"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Determina el tiempo de vigencia de las Tablas resultantes de formulario."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "En caso de no cargar los resultados en Memoria la carga de los datos serán a peti" & _
    "ción del usuario."
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.spinEdit2.SuperTip = SuperToolTip3
        Me.spinEdit2.TabIndex = 18
        '
        'spinEdit5
        '
        Me.spinEdit5.EditValue = New Decimal(New Integer() {15, 0, 0, 0})
        Me.spinEdit5.Location = New System.Drawing.Point(214, 198)
        Me.spinEdit5.MenuManager = Me.RibbonControl
        Me.spinEdit5.Name = "spinEdit5"
        Me.spinEdit5.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spinEdit5.Properties.IsFloatValue = False
        Me.spinEdit5.Properties.Mask.EditMask = "N00"
        Me.spinEdit5.Properties.MaxValue = New Decimal(New Integer() {60, 0, 0, 0})
        Me.spinEdit5.Size = New System.Drawing.Size(193, 20)
        Me.spinEdit5.StyleController = Me.LayoutControl1
        ToolTipTitleItem7.Text = "Min"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Periodo de espera en minutos para el archivado de tablas en memoria de forma aut" & _
    "omática."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "En caso de no cargar los resultados en Memoria la carga de los datos serán a peti" & _
    "ción del usuario."
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.spinEdit5.SuperTip = SuperToolTip4
        Me.spinEdit5.TabIndex = 17
        '
        'SimpleButton2
        '
        Me.SimpleButton2.Location = New System.Drawing.Point(22, 116)
        Me.SimpleButton2.Name = "SimpleButton2"
        Me.SimpleButton2.Size = New System.Drawing.Size(385, 22)
        Me.SimpleButton2.StyleController = Me.LayoutControl1
        Me.SimpleButton2.TabIndex = 16
        Me.SimpleButton2.Text = "En caso de no cargar los resultados en Memoria la carga de los datos serán a peti" & _
    "ción del usuario."
        '
        'TimeEdit4
        '
        Me.TimeEdit4.EditValue = New Date(2018, 8, 31, 0, 0, 0, 0)
        Me.TimeEdit4.Location = New System.Drawing.Point(214, 12)
        Me.TimeEdit4.MenuManager = Me.RibbonControl
        Me.TimeEdit4.Name = "TimeEdit4"
        Me.TimeEdit4.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.TimeEdit4.Properties.Mask.EditMask = "dd/MM/yyyy"
        Me.TimeEdit4.Size = New System.Drawing.Size(50, 20)
        Me.TimeEdit4.StyleController = Me.LayoutControl1
        Me.TimeEdit4.TabIndex = 11
        '
        'GridControl6
        '
        Me.GridControl6.Location = New System.Drawing.Point(22, 38)
        Me.GridControl6.MainView = Me.GridView8
        Me.GridControl6.MenuManager = Me.RibbonControl
        Me.GridControl6.Name = "GridControl6"
        Me.GridControl6.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.repositoryItemTimeEdit2})
        Me.GridControl6.Size = New System.Drawing.Size(385, 74)
        Me.GridControl6.TabIndex = 10
        Me.GridControl6.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView8})
        '
        'GridView8
        '
        Me.GridView8.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.ColumnaMail})
        Me.GridView8.GridControl = Me.GridControl6
        Me.GridView8.Name = "GridView8"
        Me.GridView8.OptionsSelection.CheckBoxSelectorColumnWidth = 30
        Me.GridView8.OptionsSelection.MultiSelect = True
        Me.GridView8.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
        Me.GridView8.OptionsSelection.ShowCheckBoxSelectorInColumnHeader = DevExpress.Utils.DefaultBoolean.[True]
        Me.GridView8.OptionsSelection.ShowCheckBoxSelectorInGroupRow = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView8.OptionsView.ShowGroupPanel = False
        Me.GridView8.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.ColumnaMail, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'SimpleButton1
        '
        Me.SimpleButton1.Location = New System.Drawing.Point(268, 12)
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Size = New System.Drawing.Size(139, 22)
        Me.SimpleButton1.StyleController = Me.LayoutControl1
        Me.SimpleButton1.TabIndex = 9
        Me.SimpleButton1.Text = ""
        '
        'CheckEdit1
        '
        Me.CheckEdit1.Location = New System.Drawing.Point(22, 305)
        Me.CheckEdit1.MenuManager = Me.RibbonControl
        Me.CheckEdit1.Name = "CheckEdit1"
        Me.CheckEdit1.Properties.Caption = ""
        Me.CheckEdit1.Size = New System.Drawing.Size(385, 20)
        Me.CheckEdit1.StyleController = Me.LayoutControl1
        ToolTipTitleItem9.Text = ""
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = ""
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "En caso de no cargar los resultados en Memoria la carga de los datos serán a peti" & _
    "ción del usuario."
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.CheckEdit1.SuperTip = SuperToolTip5
        Me.CheckEdit1.TabIndex = 7
        '
        'spinEdit3
        '
        Me.spinEdit3.EditValue = New Decimal(New Integer() {5, 0, 0, 0})
        Me.spinEdit3.Location = New System.Drawing.Point(214, 222)
        Me.spinEdit3.MenuManager = Me.RibbonControl
        Me.spinEdit3.Name = "spinEdit3"
        Me.spinEdit3.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spinEdit3.Properties.IsFloatValue = False
        Me.spinEdit3.Properties.Mask.EditMask = "N00"
        Me.spinEdit3.Properties.MaxValue = New Decimal(New Integer() {60, 0, 0, 0})
        Me.spinEdit3.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.spinEdit3.Size = New System.Drawing.Size(193, 20)
        Me.spinEdit3.StyleController = Me.LayoutControl1
        ToolTipTitleItem11.Text = "Min"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Periodo de vigencia en minutos de las tablas resultantes."
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "En caso de no cargar los resultados en Memoria la carga de los datos serán a peti" & _
    "ción del usuario."
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.spinEdit3.SuperTip = SuperToolTip6
        Me.spinEdit3.TabIndex = 6
        '
        'spinEdit4
        '
        Me.spinEdit4.EditValue = New Decimal(New Integer() {3, 0, 0, 0})
        Me.spinEdit4.Location = New System.Drawing.Point(214, 174)
        Me.spinEdit4.MenuManager = Me.RibbonControl
        Me.spinEdit4.Name = "spinEdit4"
        Me.spinEdit4.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spinEdit4.Properties.IsFloatValue = False
        Me.spinEdit4.Properties.Mask.EditMask = "N00"
        Me.spinEdit4.Properties.MaxValue = New Decimal(New Integer() {10, 0, 0, 0})
        Me.spinEdit4.Size = New System.Drawing.Size(193, 20)
        Me.spinEdit4.StyleController = Me.LayoutControl1
        ToolTipTitleItem13.Text = ""
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = ""
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = "En caso de no cargar los resultados en Memoria la carga de los datos serán a peti" & _
    "ción del usuario."
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.spinEdit4.SuperTip = SuperToolTip7
        Me.spinEdit4.TabIndex = 5
        '
        'GrupoOpciones
        '
        Me.GrupoOpciones.AppearanceGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.GrupoOpciones.AppearanceGroup.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.GrupoOpciones.AppearanceGroup.BorderColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.GrupoOpciones.AppearanceGroup.Options.UseBackColor = True
        Me.GrupoOpciones.AppearanceGroup.Options.UseBorderColor = True
        Me.GrupoOpciones.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.GrupoOpciones.GroupBordersVisible = False
        Me.GrupoOpciones.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem7, Me.LayoutControlItem8, Me.LayoutControlItem9, Me.LayoutControlItem10, Me.LayoutControlItem11, Me.LayoutControlItem12, Me.LayoutControlItem13, Me.LayoutControlItem14, Me.SimpleLabelItem3, Me.LayoutControlItem15, Me.LayoutControlItem16, Me.LayoutControlItem17, Me.SimpleSeparator1, Me.LayoutControlItem18, Me.LayoutControlItem19, Me.LayoutControlItem20, Me.LayoutControlItem21, Me.LayoutControlItem22, Me.SimpleLabelItem6})
        Me.GrupoOpciones.Name = "Root"
        Me.GrupoOpciones.Padding = New DevExpress.XtraLayout.Utils.Padding(20, 20, 10, 10)
        Me.GrupoOpciones.Size = New System.Drawing.Size(429, 409)
        Me.GrupoOpciones.TextVisible = False
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.CheckEdit1
        Me.LayoutControlItem7.Location = New System.Drawing.Point(0, 293)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(389, 24)
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem7.TextVisible = False
        '
        'LayoutControlItem8
        '
        Me.LayoutControlItem8.Control = Me.SimpleButton1
        Me.LayoutControlItem8.Location = New System.Drawing.Point(246, 0)
        Me.LayoutControlItem8.Name = "LayoutControlItem8"
        Me.LayoutControlItem8.Size = New System.Drawing.Size(143, 26)
        Me.LayoutControlItem8.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem8.TextVisible = False
        '
        'LayoutControlItem9
        '
        Me.LayoutControlItem9.Control = Me.GridControl6
        Me.LayoutControlItem9.Location = New System.Drawing.Point(0, 26)
        Me.LayoutControlItem9.Name = "LayoutControlItem9"
        Me.LayoutControlItem9.Size = New System.Drawing.Size(389, 78)
        Me.LayoutControlItem9.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem9.TextVisible = False
        '
        'LayoutControlItem10
        '
        Me.LayoutControlItem10.AppearanceItemCaption.Options.UseTextOptions = True
        Me.LayoutControlItem10.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.[Far]
        Me.LayoutControlItem10.Control = Me.TimeEdit4
        Me.LayoutControlItem10.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem10.Name = "LayoutControlItem10"
        Me.LayoutControlItem10.Size = New System.Drawing.Size(246, 26)
        Me.LayoutControlItem10.Text = "Archivar automáticamente las tablas resultado en Memoria cada"
        Me.LayoutControlItem10.TextSize = New System.Drawing.Size(189, 13)
        '
        'LayoutControlItem11
        '
        Me.LayoutControlItem11.AppearanceItemCaption.Options.UseTextOptions = True
        Me.LayoutControlItem11.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.[Far]
        Me.LayoutControlItem11.Control = Me.spinEdit4
        Me.LayoutControlItem11.Location = New System.Drawing.Point(0, 162)
        Me.LayoutControlItem11.Name = "LayoutControlItem11"
        Me.LayoutControlItem11.Size = New System.Drawing.Size(389, 24)
        Me.LayoutControlItem11.Text = "Es un sólo periodo para cualquier tabla almacenada en RAM 1 sola vez"
        Me.LayoutControlItem11.TextSize = New System.Drawing.Size(189, 13)
        '
        'LayoutControlItem12
        '
        Me.LayoutControlItem12.AppearanceItemCaption.Options.UseTextOptions = True
        Me.LayoutControlItem12.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.[Far]
        Me.LayoutControlItem12.Control = Me.spinEdit5
        Me.LayoutControlItem12.Location = New System.Drawing.Point(0, 186)
        Me.LayoutControlItem12.Name = "LayoutControlItem12"
        Me.LayoutControlItem12.Size = New System.Drawing.Size(389, 24)
        Me.LayoutControlItem12.Text = "Descargar tablas en RAM almacenadas hace más de "
        Me.LayoutControlItem12.TextSize = New System.Drawing.Size(189, 13)
        '
        'LayoutControlItem13
        '
        Me.LayoutControlItem13.AppearanceItemCaption.Options.UseTextOptions = True
        Me.LayoutControlItem13.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.[Far]
        Me.LayoutControlItem13.Control = Me.spinEdit3
        Me.LayoutControlItem13.Location = New System.Drawing.Point(0, 210)
        Me.LayoutControlItem13.Name = "LayoutControlItem13"
        Me.LayoutControlItem13.Size = New System.Drawing.Size(389, 24)
        Me.LayoutControlItem13.Text = "Conservar tablas Totales almacenadas hace sólo menos de"
        Me.LayoutControlItem13.TextSize = New System.Drawing.Size(189, 13)
        '
        'LayoutControlItem14
        '
        Me.LayoutControlItem14.AppearanceItemCaption.Options.UseTextOptions = True
        Me.LayoutControlItem14.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.[Far]
        Me.LayoutControlItem14.Control = Me.spinEdit2
        Me.LayoutControlItem14.Location = New System.Drawing.Point(0, 138)
        Me.LayoutControlItem14.Name = "LayoutControlItem14"
        Me.LayoutControlItem14.Size = New System.Drawing.Size(246, 24)
        Me.LayoutControlItem14.Text = "Conservar la tabla resultado del formulario durante"
        Me.LayoutControlItem14.TextSize = New System.Drawing.Size(189, 13)
        '
        'SimpleLabelItem3
        '
        Me.SimpleLabelItem3.AllowHotTrack = False
        Me.SimpleLabelItem3.Location = New System.Drawing.Point(246, 138)
        Me.SimpleLabelItem3.MaxSize = New System.Drawing.Size(200, 17)
        Me.SimpleLabelItem3.MinSize = New System.Drawing.Size(50, 17)
        Me.SimpleLabelItem3.Name = "SimpleLabelItem3"
        Me.SimpleLabelItem3.Size = New System.Drawing.Size(143, 24)
        Me.SimpleLabelItem3.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.SimpleLabelItem3.Text = "Horas"
        Me.SimpleLabelItem3.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.SimpleLabelItem3.TextSize = New System.Drawing.Size(50, 20)
        '
        'LayoutControlItem15
        '
        Me.LayoutControlItem15.Control = Me.CheckEdit2
        Me.LayoutControlItem15.Location = New System.Drawing.Point(0, 341)
        Me.LayoutControlItem15.Name = "LayoutControlItem15"
        Me.LayoutControlItem15.Size = New System.Drawing.Size(389, 24)
        Me.LayoutControlItem15.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem15.TextVisible = False
        '
        'LayoutControlItem16
        '
        Me.LayoutControlItem16.Control = Me.CheckEdit3
        Me.LayoutControlItem16.Location = New System.Drawing.Point(0, 317)
        Me.LayoutControlItem16.Name = "LayoutControlItem16"
        Me.LayoutControlItem16.Size = New System.Drawing.Size(389, 24)
        Me.LayoutControlItem16.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem16.TextVisible = False
        '
        'LayoutControlItem17
        '
        Me.LayoutControlItem17.Control = Me.ComboBoxEdit1
        Me.LayoutControlItem17.Location = New System.Drawing.Point(0, 365)
        Me.LayoutControlItem17.Name = "LayoutControlItem17"
        Me.LayoutControlItem17.Size = New System.Drawing.Size(389, 24)
        Me.LayoutControlItem17.Text = "Tamaño max de una tabla"
        Me.LayoutControlItem17.TextSize = New System.Drawing.Size(189, 13)
        '
        'SimpleSeparator1
        '
        Me.SimpleSeparator1.AllowHotTrack = False
        Me.SimpleSeparator1.Location = New System.Drawing.Point(0, 234)
        Me.SimpleSeparator1.Name = "SimpleSeparator1"
        Me.SimpleSeparator1.Size = New System.Drawing.Size(389, 11)
        Me.SimpleSeparator1.Spacing = New DevExpress.XtraLayout.Utils.Padding(0, 0, 5, 5)
        '
        'LayoutControlItem18
        '
        Me.LayoutControlItem18.AppearanceItemCaption.Options.UseTextOptions = True
        Me.LayoutControlItem18.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.[Far]
        Me.LayoutControlItem18.Control = Me.spinEdit1
        Me.LayoutControlItem18.Location = New System.Drawing.Point(0, 245)
        Me.LayoutControlItem18.Name = "LayoutControlItem18"
        Me.LayoutControlItem18.OptionsToolTip.ToolTip = "Determina la cantidad de datos maximos que se guardaran en Memoria."
        Me.LayoutControlItem18.OptionsToolTip.ToolTipTitle = "Kb de RAM"
        Me.LayoutControlItem18.Size = New System.Drawing.Size(246, 24)
        Me.LayoutControlItem18.Text = "Máximo tamaño de datos en RAM"
        Me.LayoutControlItem18.TextSize = New System.Drawing.Size(189, 13)
        '
        'LayoutControlItem19
        '
        Me.LayoutControlItem19.AppearanceItemCaption.Options.UseTextOptions = True
        Me.LayoutControlItem19.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.[Far]
        Me.LayoutControlItem19.Control = Me.spinEditMBClientes
        Me.LayoutControlItem19.Location = New System.Drawing.Point(0, 269)
        Me.LayoutControlItem19.Name = "LayoutControlItem19"
        Me.LayoutControlItem19.OptionsToolTip.IconToolTipTitle = "Max Size de datos en RAM"
        Me.LayoutControlItem19.OptionsToolTip.ToolTipTitle = "Kb de RAM"
        Me.LayoutControlItem19.Size = New System.Drawing.Size(246, 24)
        Me.LayoutControlItem19.Text = "Máximo tamaño Tablas Resultado totales en RAM"
        Me.LayoutControlItem19.TextSize = New System.Drawing.Size(189, 13)
        '
        'LayoutControlItem20
        '
        Me.LayoutControlItem20.Control = Me.label22
        Me.LayoutControlItem20.Location = New System.Drawing.Point(317, 245)
        Me.LayoutControlItem20.Name = "LayoutControlItem20"
        Me.LayoutControlItem20.Size = New System.Drawing.Size(72, 24)
        Me.LayoutControlItem20.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem20.TextVisible = False
        '
        'LayoutControlItem21
        '
        Me.LayoutControlItem21.Control = Me.label24
        Me.LayoutControlItem21.Location = New System.Drawing.Point(246, 269)
        Me.LayoutControlItem21.Name = "LayoutControlItem21"
        Me.LayoutControlItem21.Size = New System.Drawing.Size(143, 24)
        Me.LayoutControlItem21.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem21.TextVisible = False
        '
        'LayoutControlItem22
        '
        Me.LayoutControlItem22.Control = Me.SimpleButton2
        Me.LayoutControlItem22.Location = New System.Drawing.Point(0, 104)
        Me.LayoutControlItem22.Name = "LayoutControlItem22"
        Me.LayoutControlItem22.Padding = New DevExpress.XtraLayout.Utils.Padding(2, 2, 2, 10)
        Me.LayoutControlItem22.Size = New System.Drawing.Size(389, 34)
        Me.LayoutControlItem22.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem22.TextVisible = False
        '
        'XtraTabControl1
        '
        Me.XtraTabControl1.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.XtraTabControl1.Appearance.Options.UseBackColor = True
        Me.XtraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XtraTabControl1.Location = New System.Drawing.Point(0, 0)
        Me.XtraTabControl1.Name = "XtraTabControl1"
        Me.XtraTabControl1.SelectedTabPage = Me.TPGeneral
        Me.XtraTabControl1.Size = New System.Drawing.Size(431, 434)
        Me.XtraTabControl1.TabIndex = 1
        Me.XtraTabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.TPGeneral, Me.TPDetalles})
        '
        'TPGeneral
        '
        Me.TPGeneral.Controls.Add(Me.LayoutControl1)
        Me.TPGeneral.Name = "TPGeneral"
        Me.TPGeneral.Size = New System.Drawing.Size(429, 409)
        Me.TPGeneral.Text = ""
        '
        'TPDetalles
        '
        Me.TPDetalles.Appearance.PageClient.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.TPDetalles.Appearance.PageClient.Options.UseBackColor = True
        Me.TPDetalles.Controls.Add(Me.SplitContainerControl1)
        Me.TPDetalles.Name = "TPDetalles"
        Me.TPDetalles.Size = New System.Drawing.Size(778, 389)
        Me.TPDetalles.Text = "&5-Detalles a considerar"
        '
        'SplitContainerControl1
        '
        Me.SplitContainerControl1.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.SplitContainerControl1.Appearance.Options.UseBackColor = True
        Me.SplitContainerControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerControl1.Horizontal = False
        Me.SplitContainerControl1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerControl1.Name = "SplitContainerControl1"
        Me.SplitContainerControl1.Panel1.Controls.Add(Me.LayoutControlDetalles)
        Me.SplitContainerControl1.Panel1.Text = "Panel1"
        Me.SplitContainerControl1.Panel2.Controls.Add(Me.LayoutControlFiltros)
        Me.SplitContainerControl1.Panel2.Text = "Panel2"
        Me.SplitContainerControl1.Size = New System.Drawing.Size(778, 389)
        Me.SplitContainerControl1.SplitterPosition = 269
        Me.SplitContainerControl1.TabIndex = 0
        Me.SplitContainerControl1.Text = "SplitContainerControl1"
        '
        'LayoutControlDetalles
        '
        Me.LayoutControlDetalles.Controls.Add(Me.cmdEditaDetalle)
        Me.LayoutControlDetalles.Controls.Add(Me.TBBuscaClienteANadirDetalles)
        Me.LayoutControlDetalles.Controls.Add(Me.simpleButton8)
        Me.LayoutControlDetalles.Controls.Add(Me.btnAnadirDetalle)
        Me.LayoutControlDetalles.Controls.Add(Me.FilasDetalles)
        Me.LayoutControlDetalles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControlDetalles.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlDetalles.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LayoutControlDetalles.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlDetalles.Name = "LayoutControlDetalles"
        Me.LayoutControlDetalles.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControlDetalles.Root = Me.LayoutControlDetallesGroup
        Me.LayoutControlDetalles.Size = New System.Drawing.Size(778, 269)
        Me.LayoutControlDetalles.TabIndex = 0
        Me.LayoutControlDetalles.Text = "LayoutControlDetalles"
        '
        'cmdEditaDetalle
        '
        Me.cmdEditaDetalle.Location = New System.Drawing.Point(525, 12)
        Me.cmdEditaDetalle.Name = "cmdEditaDetalle"
        Me.cmdEditaDetalle.Size = New System.Drawing.Size(198, 22)
        Me.cmdEditaDetalle.StyleController = Me.LayoutControlDetalles
        Me.cmdEditaDetalle.TabIndex = 9
        Me.cmdEditaDetalle.Text = "Editar Detalle de EMail"
        '
        'TBBuscaClienteANadirDetalles
        '
        Me.TBBuscaClienteANadirDetalles.Location = New System.Drawing.Point(84, 12)
        Me.TBBuscaClienteANadirDetalles.MenuManager = Me.RibbonControl
        Me.TBBuscaClienteANadirDetalles.Name = "TBBuscaClienteANadirDetalles"
        Me.TBBuscaClienteANadirDetalles.Size = New System.Drawing.Size(432, 20)
        Me.TBBuscaClienteANadirDetalles.StyleController = Me.LayoutControlDetalles
        ToolTipTitleItem15.Text = "Buscar Cliente para añadir"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "Búsqueda realizada por Razón Social."
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "En caso de no cargar los resultados en Memoria la carga de los datos serán a peti" & _
    "ción del usuario."
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem8)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.TBBuscaClienteANadirDetalles.SuperTip = SuperToolTip8
        Me.TBBuscaClienteANadirDetalles.TabIndex = 8
        '
        'simpleButton8
        '
        Me.simpleButton8.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.simpleButton8.Appearance.ForeColor = System.Drawing.Color.Maroon
        Me.simpleButton8.Appearance.Options.UseFont = True
        Me.simpleButton8.Appearance.Options.UseForeColor = True
        Me.simpleButton8.ImageOptions.Image = Global.LORVAVEX.MINETRA.My.Resources.Resources.Delete_256
        Me.simpleButton8.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.TopCenter
        Me.simpleButton8.Location = New System.Drawing.Point(687, 70)
        Me.simpleButton8.Name = "simpleButton8"
        Me.simpleButton8.Size = New System.Drawing.Size(79, 28)
        Me.simpleButton8.StyleController = Me.LayoutControlDetalles
        Me.simpleButton8.TabIndex = 7
        '
        'btnAnadirDetalle
        '
        Me.btnAnadirDetalle.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAnadirDetalle.Appearance.ForeColor = System.Drawing.Color.RoyalBlue
        Me.btnAnadirDetalle.Appearance.Options.UseFont = True
        Me.btnAnadirDetalle.Appearance.Options.UseForeColor = True
        Me.btnAnadirDetalle.ImageOptions.Image = Global.LORVAVEX.MINETRA.My.Resources.Resources.Add_256
        Me.btnAnadirDetalle.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.TopCenter
        Me.btnAnadirDetalle.Location = New System.Drawing.Point(687, 38)
        Me.btnAnadirDetalle.Name = "btnAnadirDetalle"
        Me.btnAnadirDetalle.Size = New System.Drawing.Size(79, 28)
        Me.btnAnadirDetalle.StyleController = Me.LayoutControlDetalles
        Me.btnAnadirDetalle.TabIndex = 6
        '
        'FilasDetalles
        '
        Me.FilasDetalles.Location = New System.Drawing.Point(12, 38)
        Me.FilasDetalles.MainView = Me.GridView1
        Me.FilasDetalles.Name = "FilasDetalles"
        Me.FilasDetalles.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.repositoryItemLookUpEdit1, Me.repositoryItemTextEdit1})
        Me.FilasDetalles.Size = New System.Drawing.Size(671, 219)
        Me.FilasDetalles.TabIndex = 5
        Me.FilasDetalles.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.ColumnaEMailsIncluidosEMails, Me.ColumnaEMailsIncluidosClientes})
        Me.GridView1.GridControl = Me.FilasDetalles
        Me.GridView1.Name = "GridView1"
        Me.GridView1.NewItemRowText = "Nuevo  Detalle de EMail Pulse para añadir..."
        Me.GridView1.OptionsEditForm.EditFormColumnCount = 1
        Me.GridView1.OptionsNavigation.EnterMoveNextColumn = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.OptionsView.ShowViewCaption = True
        Me.GridView1.ViewCaption = "Detalles de EMail: asunto, mensaje, nombre de fichero"
        '
        'ColumnaEMailsIncluidosEMails
        '
        Me.ColumnaEMailsIncluidosEMails.Caption = "EMail de Cliente"
        Me.ColumnaEMailsIncluidosEMails.FieldName = "EMailDestinatario"
        Me.ColumnaEMailsIncluidosEMails.Name = "ColumnaEMailsIncluidosEMails"
        Me.ColumnaEMailsIncluidosEMails.OptionsColumn.AllowEdit = False
        Me.ColumnaEMailsIncluidosEMails.OptionsColumn.ReadOnly = True
        Me.ColumnaEMailsIncluidosEMails.Visible = True
        Me.ColumnaEMailsIncluidosEMails.VisibleIndex = 0
        '
        'ColumnaEMailsIncluidosClientes
        '
        Me.ColumnaEMailsIncluidosClientes.Caption = "Nombre Cliente"
        Me.ColumnaEMailsIncluidosClientes.FieldName = "ClienteNombre"
        Me.ColumnaEMailsIncluidosClientes.Name = "ColumnaEMailsIncluidosClientes"
        Me.ColumnaEMailsIncluidosClientes.OptionsColumn.AllowEdit = False
        Me.ColumnaEMailsIncluidosClientes.Visible = True
        Me.ColumnaEMailsIncluidosClientes.VisibleIndex = 1
        '
        'repositoryItemLookUpEdit1
        '
        Me.repositoryItemLookUpEdit1.AutoHeight = False
        Me.repositoryItemLookUpEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.repositoryItemLookUpEdit1.Name = "repositoryItemLookUpEdit1"
        '
        'repositoryItemTextEdit1
        '
        Me.repositoryItemTextEdit1.AutoHeight = False
        Me.repositoryItemTextEdit1.Name = "repositoryItemTextEdit1"
        '
        'LayoutControlDetallesGroup
        '
        Me.LayoutControlDetallesGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlDetallesGroup.GroupBordersVisible = False
        Me.LayoutControlDetallesGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem23, Me.LayoutControlItem24, Me.LayoutControlItem25, Me.LayoutControlItem27, Me.LayoutControlItem28})
        Me.LayoutControlDetallesGroup.Name = "LayoutControlDetallesGroup"
        Me.LayoutControlDetallesGroup.Size = New System.Drawing.Size(778, 269)
        Me.LayoutControlDetallesGroup.TextVisible = False
        '
        'LayoutControlItem23
        '
        Me.LayoutControlItem23.Control = Me.FilasDetalles
        Me.LayoutControlItem23.Location = New System.Drawing.Point(0, 26)
        Me.LayoutControlItem23.Name = "LayoutControlItem23"
        Me.LayoutControlItem23.Size = New System.Drawing.Size(675, 223)
        Me.LayoutControlItem23.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem23.TextVisible = False
        '
        'LayoutControlItem24
        '
        Me.LayoutControlItem24.Control = Me.btnAnadirDetalle
        Me.LayoutControlItem24.Location = New System.Drawing.Point(675, 26)
        Me.LayoutControlItem24.Name = "LayoutControlItem24"
        Me.LayoutControlItem24.Size = New System.Drawing.Size(83, 32)
        Me.LayoutControlItem24.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem24.TextVisible = False
        '
        'LayoutControlItem25
        '
        Me.LayoutControlItem25.Control = Me.simpleButton8
        Me.LayoutControlItem25.Location = New System.Drawing.Point(675, 58)
        Me.LayoutControlItem25.Name = "LayoutControlItem25"
        Me.LayoutControlItem25.Size = New System.Drawing.Size(83, 191)
        Me.LayoutControlItem25.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem25.TextVisible = False
        '
        'LayoutControlItem27
        '
        Me.LayoutControlItem27.AppearanceItemCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LayoutControlItem27.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem27.Control = Me.TBBuscaClienteANadirDetalles
        Me.LayoutControlItem27.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem27.Name = "LayoutControlItem27"
        Me.LayoutControlItem27.Size = New System.Drawing.Size(513, 26)
        Me.LayoutControlItem27.Spacing = New DevExpress.XtraLayout.Utils.Padding(0, 5, 0, 0)
        Me.LayoutControlItem27.Text = "Buscar Cliente para añadir"
        Me.LayoutControlItem27.TextSize = New System.Drawing.Size(69, 13)
        '
        'LayoutControlItem28
        '
        Me.LayoutControlItem28.Control = Me.cmdEditaDetalle
        Me.LayoutControlItem28.Location = New System.Drawing.Point(513, 0)
        Me.LayoutControlItem28.Name = "LayoutControlItem28"
        Me.LayoutControlItem28.Size = New System.Drawing.Size(245, 26)
        Me.LayoutControlItem28.Spacing = New DevExpress.XtraLayout.Utils.Padding(0, 43, 0, 0)
        Me.LayoutControlItem28.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem28.TextVisible = False
        '
        'LayoutControlFiltros
        '
        Me.LayoutControlFiltros.Controls.Add(Me.cmdFiltraDetalles)
        Me.LayoutControlFiltros.Controls.Add(Me.cmdLimpiaFiltro)
        Me.LayoutControlFiltros.Controls.Add(Me.cboTipoFiltro)
        Me.LayoutControlFiltros.Controls.Add(Me.TxtColumnaFiltro)
        Me.LayoutControlFiltros.Controls.Add(Me.LabelControl6)
        Me.LayoutControlFiltros.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControlFiltros.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlFiltros.Name = "LayoutControlFiltros"
        Me.LayoutControlFiltros.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(837, 284, 650, 400)
        Me.LayoutControlFiltros.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControlFiltros.Root = Me.LayoutControlItem6
        Me.LayoutControlFiltros.Size = New System.Drawing.Size(778, 110)
        Me.LayoutControlFiltros.TabIndex = 0
        Me.LayoutControlFiltros.Text = "LayoutControlFiltros"
        '
        'cmdFiltraDetalles
        '
        Me.cmdFiltraDetalles.ImageOptions.Image = Global.LORVAVEX.MINETRA.My.Resources.Resources.Add_256
        Me.cmdFiltraDetalles.Location = New System.Drawing.Point(433, 88)
        Me.cmdFiltraDetalles.Name = "cmdFiltraDetalles"
        Me.cmdFiltraDetalles.Size = New System.Drawing.Size(333, 22)
        Me.cmdFiltraDetalles.StyleController = Me.LayoutControlFiltros
        ToolTipTitleItem17.Text = "Filtrar por"
        ToolTipItem9.LeftIndent = 6
        ToolTipItem9.Text = "El filtro lo realizará en una lista de Detalles de EMail ya descargada anteriorme" & _
    "nte. "
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = "En caso de no cargar los resultados en Memoria la carga de los datos serán a peti" & _
    "ción del usuario."
        SuperToolTip9.Items.Add(ToolTipTitleItem17)
        SuperToolTip9.Items.Add(ToolTipItem9)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip9.Items.Add(ToolTipTitleItem18)
        Me.cmdFiltraDetalles.SuperTip = SuperToolTip9
        Me.cmdFiltraDetalles.TabIndex = 8
        Me.cmdFiltraDetalles.Text = "Filtrar por"
        '
        'cmdLimpiaFiltro
        '
        Me.cmdLimpiaFiltro.ImageOptions.Image = Global.LORVAVEX.MINETRA.My.Resources.Resources.Delete_256
        Me.cmdLimpiaFiltro.Location = New System.Drawing.Point(143, 88)
        Me.cmdLimpiaFiltro.Name = "cmdLimpiaFiltro"
        Me.cmdLimpiaFiltro.Size = New System.Drawing.Size(286, 22)
        Me.cmdLimpiaFiltro.StyleController = Me.LayoutControlFiltros
        ToolTipTitleItem19.Text = "Limpiar filtro"
        ToolTipItem10.LeftIndent = 6
        ToolTipItem10.Text = "Borra los filtros realizados."
        ToolTipTitleItem20.LeftIndent = 6
        ToolTipTitleItem20.Text = "En caso de no cargar los resultados en Memoria la carga de los datos serán a peti" & _
    "ción del usuario."
        SuperToolTip10.Items.Add(ToolTipTitleItem19)
        SuperToolTip10.Items.Add(ToolTipItem10)
        SuperToolTip10.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip10.Items.Add(ToolTipTitleItem20)
        Me.cmdLimpiaFiltro.SuperTip = SuperToolTip10
        Me.cmdLimpiaFiltro.TabIndex = 7
        Me.cmdLimpiaFiltro.Text = "Limpiar filtro"
        '
        'cboTipoFiltro
        '
        Me.cboTipoFiltro.Location = New System.Drawing.Point(79, 64)
        Me.cboTipoFiltro.MenuManager = Me.RibbonControl
        Me.cboTipoFiltro.Name = "cboTipoFiltro"
        Me.cboTipoFiltro.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboTipoFiltro.Size = New System.Drawing.Size(687, 20)
        Me.cboTipoFiltro.StyleController = Me.LayoutControlFiltros
        ToolTipTitleItem21.Text = "Nombre Cliente"
        ToolTipItem11.LeftIndent = 6
        ToolTipItem11.Text = ""
        ToolTipTitleItem22.LeftIndent = 6
        ToolTipTitleItem22.Text = "En caso de no cargar los resultados en Memoria la carga de los datos serán a peti" & _
    "ción del usuario."
        SuperToolTip11.Items.Add(ToolTipTitleItem21)
        SuperToolTip11.Items.Add(ToolTipItem11)
        SuperToolTip11.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip11.Items.Add(ToolTipTitleItem22)
        Me.cboTipoFiltro.SuperTip = SuperToolTip11
        Me.cboTipoFiltro.TabIndex = 6
        '
        'TxtColumnaFiltro
        '
        Me.TxtColumnaFiltro.Location = New System.Drawing.Point(79, 40)
        Me.TxtColumnaFiltro.MenuManager = Me.RibbonControl
        Me.TxtColumnaFiltro.Name = "TxtColumnaFiltro"
        Me.TxtColumnaFiltro.Size = New System.Drawing.Size(687, 20)
        Me.TxtColumnaFiltro.StyleController = Me.LayoutControlFiltros
        ToolTipTitleItem23.Text = "EMail de Cliente"
        ToolTipItem12.LeftIndent = 6
        ToolTipItem12.Text = ""
        ToolTipTitleItem24.LeftIndent = 6
        ToolTipTitleItem24.Text = "En caso de no cargar los resultados en Memoria la carga de los datos serán a peti" & _
    "ción del usuario."
        SuperToolTip12.Items.Add(ToolTipTitleItem23)
        SuperToolTip12.Items.Add(ToolTipItem12)
        SuperToolTip12.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip12.Items.Add(ToolTipTitleItem24)
        Me.TxtColumnaFiltro.SuperTip = SuperToolTip12
        Me.TxtColumnaFiltro.TabIndex = 5
        '
        'LabelControl6
        '
        Me.LabelControl6.Appearance.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl6.Appearance.Options.UseFont = True
        Me.LabelControl6.Location = New System.Drawing.Point(12, 12)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(107, 14)
        Me.LabelControl6.StyleController = Me.LayoutControlFiltros
        Me.LabelControl6.TabIndex = 4
        Me.LabelControl6.Text = "Filtrar por datos"
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlItem6.GroupBordersVisible = False
        Me.LayoutControlItem6.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem26, Me.EmptySpaceItem1, Me.SimpleLabelItem4, Me.SimpleLabelItem5, Me.SimpleLabelItem2, Me.SimpleLabelItem1, Me.EmptySpaceItem3, Me.EmptySpaceItem2})
        Me.LayoutControlItem6.Name = "Root"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(778, 132)
        Me.LayoutControlItem6.TextVisible = False
        '
        'LayoutControlItem26
        '
        Me.LayoutControlItem26.Control = Me.LabelControl6
        Me.LayoutControlItem26.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem26.Name = "LayoutControlItem26"
        Me.LayoutControlItem26.Size = New System.Drawing.Size(758, 18)
        Me.LayoutControlItem26.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem26.TextVisible = False
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(0, 102)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(758, 10)
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'SimpleLabelItem4
        '
        Me.SimpleLabelItem4.Control = Me.TxtColumnaFiltro
        Me.SimpleLabelItem4.Location = New System.Drawing.Point(0, 28)
        Me.SimpleLabelItem4.Name = "SimpleLabelItem4"
        Me.SimpleLabelItem4.Size = New System.Drawing.Size(758, 24)
        Me.SimpleLabelItem4.Text = "EMail de Cliente"
        Me.SimpleLabelItem4.TextSize = New System.Drawing.Size(64, 13)
        '
        'SimpleLabelItem5
        '
        Me.SimpleLabelItem5.Control = Me.cboTipoFiltro
        Me.SimpleLabelItem5.Location = New System.Drawing.Point(0, 52)
        Me.SimpleLabelItem5.Name = "SimpleLabelItem5"
        Me.SimpleLabelItem5.Size = New System.Drawing.Size(758, 24)
        Me.SimpleLabelItem5.Text = "Nombre Cliente"
        Me.SimpleLabelItem5.TextSize = New System.Drawing.Size(64, 13)
        '
        'SimpleLabelItem2
        '
        Me.SimpleLabelItem2.Control = Me.cmdLimpiaFiltro
        Me.SimpleLabelItem2.Location = New System.Drawing.Point(131, 76)
        Me.SimpleLabelItem2.Name = "SimpleLabelItem2"
        Me.SimpleLabelItem2.Size = New System.Drawing.Size(290, 26)
        Me.SimpleLabelItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.SimpleLabelItem2.TextVisible = False
        '
        'SimpleLabelItem1
        '
        Me.SimpleLabelItem1.Control = Me.cmdFiltraDetalles
        Me.SimpleLabelItem1.Location = New System.Drawing.Point(421, 76)
        Me.SimpleLabelItem1.Name = "SimpleLabelItem1"
        Me.SimpleLabelItem1.Size = New System.Drawing.Size(337, 26)
        Me.SimpleLabelItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.SimpleLabelItem1.TextVisible = False
        '
        'EmptySpaceItem3
        '
        Me.EmptySpaceItem3.AllowHotTrack = False
        Me.EmptySpaceItem3.Location = New System.Drawing.Point(0, 76)
        Me.EmptySpaceItem3.Name = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Size = New System.Drawing.Size(131, 26)
        Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(0, 18)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(758, 10)
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "Add_16.ico")
        '
        'ComboBoxEdit2
        '
        Me.ComboBoxEdit2.Location = New System.Drawing.Point(268, 257)
        Me.ComboBoxEdit2.MenuManager = Me.RibbonControl
        Me.ComboBoxEdit2.Name = "ComboBoxEdit2"
        Me.ComboBoxEdit2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit2.Properties.Items.AddRange(New Object() {"Kb", "Mb"})
        Me.ComboBoxEdit2.Size = New System.Drawing.Size(67, 20)
        Me.ComboBoxEdit2.StyleController = Me.LayoutControl1
        Me.ComboBoxEdit2.TabIndex = 26
        '
        'SimpleLabelItem6
        '
        Me.SimpleLabelItem6.Control = Me.ComboBoxEdit2
        Me.SimpleLabelItem6.Location = New System.Drawing.Point(246, 245)
        Me.SimpleLabelItem6.Name = "SimpleLabelItem6"
        Me.SimpleLabelItem6.Size = New System.Drawing.Size(71, 24)
        Me.SimpleLabelItem6.Text = "ComboBoxEdit2"
        Me.SimpleLabelItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.SimpleLabelItem6.TextVisible = False
        '
        'Frm_Gen_EMails_Config__Edit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(431, 599)
        Me.DescripcionFormulario = "Configura los parámetros para la generación automatizada de correos electrónicos." & _
    "  Puede ejecutar esta configuración en cualquier momento y fecha para enviar con t" & _
    "odos los ficheros anexos al eMail de cada Cliente."
        Me.FechaCreacionFormulario = New Date(2019, 5, 22, 10, 59, 11, 0)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.IconOptions.Icon = CType(resources.GetObject("Frm_Gen_EMails_Config__Edit.IconOptions.Icon"), System.Drawing.Icon)
        Me.IconOptions.ShowIcon = False
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_Gen_EMails_Config__Edit"
        Me.ProgramadorAutor = "Pedro Gómez Ruiz"
        Me.ShowInTaskbar = False
        Me.Text = "Generar EMail's de Comunicación con Clientes"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.repositoryItemTimeEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.spinEditMBClientes.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spinEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spinEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spinEdit5.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TimeEdit4.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spinEdit3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spinEdit4.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrupoOpciones, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleLabelItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem17, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleSeparator1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem19, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem21, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem22, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabControl1.ResumeLayout(False)
        Me.TPGeneral.ResumeLayout(False)
        Me.TPDetalles.ResumeLayout(False)
        CType(Me.SplitContainerControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerControl1.ResumeLayout(False)
        CType(Me.LayoutControlDetalles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControlDetalles.ResumeLayout(False)
        CType(Me.TBBuscaClienteANadirDetalles.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FilasDetalles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.repositoryItemLookUpEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.repositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlDetallesGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem23, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem24, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem25, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem27, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem28, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlFiltros, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControlFiltros.ResumeLayout(False)
        CType(Me.cboTipoFiltro.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TxtColumnaFiltro.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem26, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleLabelItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleLabelItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleLabelItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleLabelItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleLabelItem6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend ColumnaMail As DevExpress.XtraGrid.Columns.GridColumn
    Friend repositoryItemTimeEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemTimeEdit
    Friend RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend RibbonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend label24 As System.Windows.Forms.Label
    Friend label22 As System.Windows.Forms.Label
    Friend spinEditMBClientes As DevExpress.XtraEditors.SpinEdit
    Friend spinEdit1 As DevExpress.XtraEditors.SpinEdit
    Friend ComboBoxEdit1 As DevExpress.XtraEditors.ComboBoxEdit
    Friend CheckEdit3 As DevExpress.XtraEditors.CheckEdit
    Friend CheckEdit2 As DevExpress.XtraEditors.CheckEdit
    Friend spinEdit2 As DevExpress.XtraEditors.SpinEdit
    Friend spinEdit5 As DevExpress.XtraEditors.SpinEdit
    Friend SimpleButton2 As DevExpress.XtraEditors.SimpleButton
    Friend TimeEdit4 As DevExpress.XtraEditors.TimeEdit
    Friend GridControl6 As DevExpress.XtraGrid.GridControl
    Friend GridView8 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend SimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend CheckEdit1 As DevExpress.XtraEditors.CheckEdit
    Friend spinEdit3 As DevExpress.XtraEditors.SpinEdit
    Friend spinEdit4 As DevExpress.XtraEditors.SpinEdit
    Friend GrupoOpciones As DevExpress.XtraLayout.LayoutControlGroup
    Friend LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend LayoutControlItem8 As DevExpress.XtraLayout.LayoutControlItem
    Friend LayoutControlItem9 As DevExpress.XtraLayout.LayoutControlItem
    Friend LayoutControlItem10 As DevExpress.XtraLayout.LayoutControlItem
    Friend LayoutControlItem11 As DevExpress.XtraLayout.LayoutControlItem
    Friend LayoutControlItem12 As DevExpress.XtraLayout.LayoutControlItem
    Friend LayoutControlItem13 As DevExpress.XtraLayout.LayoutControlItem
    Friend LayoutControlItem14 As DevExpress.XtraLayout.LayoutControlItem
    Friend SimpleLabelItem3 As DevExpress.XtraLayout.SimpleLabelItem
    Friend LayoutControlItem15 As DevExpress.XtraLayout.LayoutControlItem
    Friend LayoutControlItem16 As DevExpress.XtraLayout.LayoutControlItem
    Friend LayoutControlItem17 As DevExpress.XtraLayout.LayoutControlItem
    Friend SimpleSeparator1 As DevExpress.XtraLayout.SimpleSeparator
    Friend LayoutControlItem18 As DevExpress.XtraLayout.LayoutControlItem
    Friend LayoutControlItem19 As DevExpress.XtraLayout.LayoutControlItem
    Friend LayoutControlItem20 As DevExpress.XtraLayout.LayoutControlItem
    Friend LayoutControlItem21 As DevExpress.XtraLayout.LayoutControlItem
    Friend LayoutControlItem22 As DevExpress.XtraLayout.LayoutControlItem
    Friend XtraTabControl1 As DevExpress.XtraTab.XtraTabControl
    Friend TPGeneral As DevExpress.XtraTab.XtraTabPage
    Friend TPDetalles As DevExpress.XtraTab.XtraTabPage
    Friend SplitContainerControl1 As DevExpress.XtraEditors.SplitContainerControl
    Friend LayoutControlDetalles As DevExpress.XtraLayout.LayoutControl
    Friend cmdEditaDetalle As DevExpress.XtraEditors.SimpleButton
    Friend TBBuscaClienteANadirDetalles As DevExpress.XtraEditors.TextEdit
    Friend simpleButton8 As DevExpress.XtraEditors.SimpleButton
    Friend btnAnadirDetalle As DevExpress.XtraEditors.SimpleButton
    Friend FilasDetalles As DevExpress.XtraGrid.GridControl
    Friend GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend ColumnaEMailsIncluidosEMails As DevExpress.XtraGrid.Columns.GridColumn
    Friend ColumnaEMailsIncluidosClientes As DevExpress.XtraGrid.Columns.GridColumn
    Friend repositoryItemLookUpEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Friend repositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend LayoutControlDetallesGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend LayoutControlItem23 As DevExpress.XtraLayout.LayoutControlItem
    Friend LayoutControlItem24 As DevExpress.XtraLayout.LayoutControlItem
    Friend LayoutControlItem25 As DevExpress.XtraLayout.LayoutControlItem
    Friend LayoutControlItem27 As DevExpress.XtraLayout.LayoutControlItem
    Friend LayoutControlItem28 As DevExpress.XtraLayout.LayoutControlItem
    Friend LayoutControlFiltros As DevExpress.XtraLayout.LayoutControl
    Friend cmdFiltraDetalles As DevExpress.XtraEditors.SimpleButton
    Friend cmdLimpiaFiltro As DevExpress.XtraEditors.SimpleButton
    Friend cboTipoFiltro As DevExpress.XtraEditors.LookUpEdit
    Friend TxtColumnaFiltro As DevExpress.XtraEditors.TextEdit
    Friend LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlGroup
    Friend LayoutControlItem26 As DevExpress.XtraLayout.LayoutControlItem
    Friend EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend SimpleLabelItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend SimpleLabelItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend SimpleLabelItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend SimpleLabelItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend EmptySpaceItem3 As DevExpress.XtraLayout.EmptySpaceItem
    Friend EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend ImageCollection1 As DevExpress.Utils.ImageCollection
    Friend ComboBoxEdit2 As DevExpress.XtraEditors.ComboBoxEdit
    Friend SimpleLabelItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend FechaCreacionFormulario As Date
End Class
