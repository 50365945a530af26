<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class CancellationRequestsForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CancellationRequestsForm))
        Me.MainPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.MainPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RunButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.CloseButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.FormLayout = New DevExpress.XtraLayout.LayoutControl()
        Me.HiddenTextBox = New System.Windows.Forms.TextBox()
        Me.RequestsGrid = New DevExpress.XtraGrid.GridControl()
        Me.RequestsGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.IssuerRfcColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.UuidColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RequestDateColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IssuerNameColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IssueDateColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TotalColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.StatusColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IssuerEmailColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ContactColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CancellationReasonColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PreviewTextColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FilterTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ApplyButton = New DevExpress.XtraEditors.SimpleButton()
        Me.RootLayoutGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.FilterLayoutItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ButtonLayoutItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.GridLayoutItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SpacerLayoutItem = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.TrailingSpacerItem = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.PreviewLayoutItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmailTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.EmailLayoutItem = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FormLayout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FormLayout.SuspendLayout()
        CType(Me.RequestsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RequestsGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FilterTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RootLayoutGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FilterLayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonLayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridLayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpacerLayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrailingSpacerItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PreviewLayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmailTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmailLayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonImageOptions.Image = CType(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image"), System.Drawing.Image)
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.RunButtonItem, Me.CloseButtonItem})
        Me.RibbonControl.MaxItemId = 11
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.MainPage})
        Me.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.RibbonControl.SearchEditItem.EditWidth = 150
        Me.RibbonControl.SearchEditItem.Id = -5000
        Me.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        Me.RibbonControl.Size = New System.Drawing.Size(835, 141)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.FormLayout)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 141)
        Me.ClientPanel.Size = New System.Drawing.Size(835, 473)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "Imagen1.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "Imagen2.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "Imagen3.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Imagen4.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "Imagen5.png")
        '
        'MainPage
        '
        Me.MainPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.MainPageGroup})
        Me.MainPage.Name = "MainPage"
        Me.MainPage.Text = "Solicitudes"
        '
        'MainPageGroup
        '
        Me.MainPageGroup.ItemLinks.Add(Me.RunButtonItem)
        Me.MainPageGroup.ItemLinks.Add(Me.CloseButtonItem)
        Me.MainPageGroup.Name = "MainPageGroup"
        Me.MainPageGroup.Text = "Acciones"
        '
        'RunButtonItem
        '
        Me.RunButtonItem.Caption = "Enviar solicitudes"
        Me.RunButtonItem.Id = 9
        Me.RunButtonItem.ImageOptions.Image = CType(Global.LORVAVEX.MINETRA.My.Resources.Resources.SendImage, System.Drawing.Image)
        Me.RunButtonItem.Name = "RunButtonItem"
        Me.RunButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'CloseButtonItem
        '
        Me.CloseButtonItem.Caption = "Cerrar"
        Me.CloseButtonItem.Id = 10
        Me.CloseButtonItem.ImageOptions.Image = CType(resources.GetObject("CloseButtonItem.ImageOptions.Image"), System.Drawing.Image)
        Me.CloseButtonItem.ImageOptions.LargeImage = CType(resources.GetObject("CloseButtonItem.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.CloseButtonItem.Name = "CloseButtonItem"
        '
        'FormLayout
        '
        Me.FormLayout.Controls.Add(Me.EmailTextEdit)
        Me.FormLayout.Controls.Add(Me.HiddenTextBox)
        Me.FormLayout.Controls.Add(Me.RequestsGrid)
        Me.FormLayout.Controls.Add(Me.FilterTextEdit)
        Me.FormLayout.Controls.Add(Me.ApplyButton)
        Me.FormLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FormLayout.Location = New System.Drawing.Point(0, 0)
        Me.FormLayout.Name = "FormLayout"
        Me.FormLayout.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(716, 89, 650, 400)
        Me.FormLayout.Root = Me.RootLayoutGroup
        Me.FormLayout.Size = New System.Drawing.Size(835, 473)
        Me.FormLayout.TabIndex = 0
        Me.FormLayout.Text = "FormLayout"
        '
        'HiddenTextBox
        '
        Me.HiddenTextBox.Location = New System.Drawing.Point(148, 12)
        Me.HiddenTextBox.Multiline = True
        Me.HiddenTextBox.Name = "HiddenTextBox"
        Me.HiddenTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.HiddenTextBox.Size = New System.Drawing.Size(675, 44)
        Me.HiddenTextBox.TabIndex = 8
        '
        'RequestsGrid
        '
        Me.RequestsGrid.Location = New System.Drawing.Point(12, 153)
        Me.RequestsGrid.MainView = Me.RequestsGridView
        Me.RequestsGrid.MenuManager = Me.RibbonControl
        Me.RequestsGrid.Name = "RequestsGrid"
        Me.RequestsGrid.Size = New System.Drawing.Size(811, 308)
        Me.RequestsGrid.TabIndex = 7
        Me.RequestsGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.RequestsGridView})
        '
        'RequestsGridView
        '
        Me.RequestsGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.IssuerRfcColumn, Me.UuidColumn, Me.RequestDateColumn, Me.IssuerNameColumn, Me.IssueDateColumn, Me.TotalColumn, Me.StatusColumn, Me.IssuerEmailColumn, Me.ContactColumn, Me.CancellationReasonColumn, Me.PreviewTextColumn})
        Me.RequestsGridView.GridControl = Me.RequestsGrid
        Me.RequestsGridView.GroupCount = 1
        Me.RequestsGridView.Name = "RequestsGridView"
        Me.RequestsGridView.OptionsView.AutoCalcPreviewLineCount = True
        Me.RequestsGridView.OptionsView.ColumnAutoWidth = False
        Me.RequestsGridView.OptionsView.ShowPreview = True
        Me.RequestsGridView.OptionsView.ShowViewCaption = True
        Me.RequestsGridView.PreviewFieldName = "Resultado"
        Me.RequestsGridView.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.IssuerRfcColumn, DevExpress.Data.ColumnSortOrder.Ascending)})
        Me.RequestsGridView.ViewCaption = "Solicitudes de cancelación"
        '
        'IssuerRfcColumn
        '
        Me.IssuerRfcColumn.Caption = "RFC Emisor"
        Me.IssuerRfcColumn.FieldName = "RFCEmisor"
        Me.IssuerRfcColumn.Name = "IssuerRfcColumn"
        Me.IssuerRfcColumn.Visible = True
        Me.IssuerRfcColumn.VisibleIndex = 0
        '
        'UuidColumn
        '
        Me.UuidColumn.Caption = "Folio fiscal"
        Me.UuidColumn.FieldName = "UUID"
        Me.UuidColumn.Name = "UuidColumn"
        Me.UuidColumn.OptionsColumn.AllowEdit = False
        Me.UuidColumn.Visible = True
        Me.UuidColumn.VisibleIndex = 0
        '
        'RequestDateColumn
        '
        Me.RequestDateColumn.Caption = "Fecha solicitud"
        Me.RequestDateColumn.FieldName = "FechaDownload"
        Me.RequestDateColumn.Name = "RequestDateColumn"
        Me.RequestDateColumn.OptionsColumn.AllowEdit = False
        Me.RequestDateColumn.Visible = True
        Me.RequestDateColumn.VisibleIndex = 1
        '
        'IssuerNameColumn
        '
        Me.IssuerNameColumn.Caption = "Emisor"
        Me.IssuerNameColumn.FieldName = "EmisorRazonSocial"
        Me.IssuerNameColumn.Name = "IssuerNameColumn"
        Me.IssuerNameColumn.OptionsColumn.AllowEdit = False
        Me.IssuerNameColumn.Visible = True
        Me.IssuerNameColumn.VisibleIndex = 2
        '
        'IssueDateColumn
        '
        Me.IssueDateColumn.Caption = "Fecha emisión"
        Me.IssueDateColumn.FieldName = "FechaEmision"
        Me.IssueDateColumn.Name = "IssueDateColumn"
        Me.IssueDateColumn.OptionsColumn.AllowEdit = False
        Me.IssueDateColumn.Visible = True
        Me.IssueDateColumn.VisibleIndex = 3
        '
        'TotalColumn
        '
        Me.TotalColumn.Caption = "Total"
        Me.TotalColumn.FieldName = "Total"
        Me.TotalColumn.Name = "TotalColumn"
        Me.TotalColumn.OptionsColumn.AllowEdit = False
        Me.TotalColumn.Visible = True
        Me.TotalColumn.VisibleIndex = 4
        '
        'StatusColumn
        '
        Me.StatusColumn.Caption = "Estatus cancelación"
        Me.StatusColumn.FieldName = "EstatusCancelacion"
        Me.StatusColumn.Name = "StatusColumn"
        Me.StatusColumn.OptionsColumn.AllowEdit = False
        Me.StatusColumn.Visible = True
        Me.StatusColumn.VisibleIndex = 5
        '
        'IssuerEmailColumn
        '
        Me.IssuerEmailColumn.Caption = "Correo emisor"
        Me.IssuerEmailColumn.FieldName = "Email"
        Me.IssuerEmailColumn.Name = "IssuerEmailColumn"
        Me.IssuerEmailColumn.Visible = True
        Me.IssuerEmailColumn.VisibleIndex = 6
        '
        'ContactColumn
        '
        Me.ContactColumn.Caption = "Estatus solicitud"
        Me.ContactColumn.FieldName = "Estatus"
        Me.ContactColumn.Name = "ContactColumn"
        Me.ContactColumn.Visible = True
        Me.ContactColumn.VisibleIndex = 7
        '
        'CancellationReasonColumn
        '
        Me.CancellationReasonColumn.Caption = "Motivo cancelación"
        Me.CancellationReasonColumn.FieldName = "MotivoCancelacion"
        Me.CancellationReasonColumn.Name = "CancellationReasonColumn"
        Me.CancellationReasonColumn.Visible = True
        Me.CancellationReasonColumn.VisibleIndex = 8
        '
        'PreviewTextColumn
        '
        Me.PreviewTextColumn.Caption = "Resultado"
        Me.PreviewTextColumn.FieldName = "Resultado"
        Me.PreviewTextColumn.Name = "PreviewTextColumn"
        '
        'FilterTextEdit
        '
        Me.FilterTextEdit.Location = New System.Drawing.Point(148, 60)
        Me.FilterTextEdit.MenuManager = Me.RibbonControl
        Me.FilterTextEdit.Name = "FilterTextEdit"
        Me.FilterTextEdit.Size = New System.Drawing.Size(675, 20)
        Me.FilterTextEdit.StyleController = Me.FormLayout
        Me.FilterTextEdit.TabIndex = 5
        '
        'ApplyButton
        '
        Me.ApplyButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ApplyButton.ImageOptions.Image = CType(Global.LORVAVEX.MINETRA.My.Resources.Resources.ApplyImage, System.Drawing.Image)
        Me.ApplyButton.Location = New System.Drawing.Point(608, 108)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(215, 22)
        Me.ApplyButton.StyleController = Me.FormLayout
        Me.ApplyButton.TabIndex = 6
        Me.ApplyButton.Text = "Aplicar a todos"
        '
        'RootLayoutGroup
        '
        Me.RootLayoutGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.RootLayoutGroup.GroupBordersVisible = False
        Me.RootLayoutGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.FilterLayoutItem, Me.ButtonLayoutItem, Me.GridLayoutItem, Me.SpacerLayoutItem, Me.TrailingSpacerItem, Me.PreviewLayoutItem, Me.EmailLayoutItem})
        Me.RootLayoutGroup.Name = "RootLayoutGroup"
        Me.RootLayoutGroup.Size = New System.Drawing.Size(835, 473)
        Me.RootLayoutGroup.TextVisible = False
        '
        'FilterLayoutItem
        '
        Me.FilterLayoutItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.FilterLayoutItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Black
        Me.FilterLayoutItem.AppearanceItemCaption.Options.UseFont = True
        Me.FilterLayoutItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.FilterLayoutItem.Control = Me.FilterTextEdit
        Me.FilterLayoutItem.Location = New System.Drawing.Point(0, 48)
        Me.FilterLayoutItem.Name = "FilterLayoutItem"
        Me.FilterLayoutItem.Size = New System.Drawing.Size(815, 24)
        Me.FilterLayoutItem.Text = "Estatus:"
        Me.FilterLayoutItem.TextSize = New System.Drawing.Size(133, 13)
        '
        'ButtonLayoutItem
        '
        Me.ButtonLayoutItem.Control = Me.ApplyButton
        Me.ButtonLayoutItem.Location = New System.Drawing.Point(596, 96)
        Me.ButtonLayoutItem.Name = "ButtonLayoutItem"
        Me.ButtonLayoutItem.Size = New System.Drawing.Size(219, 26)
        Me.ButtonLayoutItem.TextSize = New System.Drawing.Size(0, 0)
        Me.ButtonLayoutItem.TextVisible = False
        '
        'GridLayoutItem
        '
        Me.GridLayoutItem.Control = Me.RequestsGrid
        Me.GridLayoutItem.Location = New System.Drawing.Point(0, 141)
        Me.GridLayoutItem.Name = "GridLayoutItem"
        Me.GridLayoutItem.Size = New System.Drawing.Size(815, 312)
        Me.GridLayoutItem.TextSize = New System.Drawing.Size(0, 0)
        Me.GridLayoutItem.TextVisible = False
        '
        'SpacerLayoutItem
        '
        Me.SpacerLayoutItem.AllowHotTrack = False
        Me.SpacerLayoutItem.Location = New System.Drawing.Point(0, 96)
        Me.SpacerLayoutItem.Name = "SpacerLayoutItem"
        Me.SpacerLayoutItem.Size = New System.Drawing.Size(596, 26)
        Me.SpacerLayoutItem.TextSize = New System.Drawing.Size(0, 0)
        '
        'TrailingSpacerItem
        '
        Me.TrailingSpacerItem.AllowHotTrack = False
        Me.TrailingSpacerItem.Location = New System.Drawing.Point(0, 122)
        Me.TrailingSpacerItem.Name = "TrailingSpacerItem"
        Me.TrailingSpacerItem.Size = New System.Drawing.Size(815, 19)
        Me.TrailingSpacerItem.TextSize = New System.Drawing.Size(0, 0)
        '
        'PreviewLayoutItem
        '
        Me.PreviewLayoutItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.PreviewLayoutItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.PreviewLayoutItem.AppearanceItemCaption.Options.UseFont = True
        Me.PreviewLayoutItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.PreviewLayoutItem.Control = Me.HiddenTextBox
        Me.PreviewLayoutItem.CustomizationFormText = "PreviewLayoutItem"
        Me.PreviewLayoutItem.Location = New System.Drawing.Point(0, 0)
        Me.PreviewLayoutItem.Name = "PreviewLayoutItem"
        Me.PreviewLayoutItem.Size = New System.Drawing.Size(815, 48)
        Me.PreviewLayoutItem.Text = "Motivo de cancelación:"
        Me.PreviewLayoutItem.TextSize = New System.Drawing.Size(133, 13)
        '
        'EmailTextEdit
        '
        Me.EmailTextEdit.Location = New System.Drawing.Point(148, 84)
        Me.EmailTextEdit.MenuManager = Me.RibbonControl
        Me.EmailTextEdit.Name = "EmailTextEdit"
        Me.EmailTextEdit.Size = New System.Drawing.Size(675, 20)
        Me.EmailTextEdit.StyleController = Me.FormLayout
        Me.EmailTextEdit.TabIndex = 9
        '
        'EmailLayoutItem
        '
        Me.EmailLayoutItem.Control = Me.EmailTextEdit
        Me.EmailLayoutItem.Location = New System.Drawing.Point(0, 72)
        Me.EmailLayoutItem.Name = "EmailLayoutItem"
        Me.EmailLayoutItem.Size = New System.Drawing.Size(815, 24)
        Me.EmailLayoutItem.Text = "Correo electrónico:"
        Me.EmailLayoutItem.TextSize = New System.Drawing.Size(133, 13)
        '
        'CancellationRequestsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(835, 638)
        Me.DescripcionFormulario = "Envío de solicitudes de cancelación"
        Me.FechaCreacionFormulario = New Date(2021, 2, 9, 19, 21, 29, 0)
        Me.IconOptions.Icon = CType(resources.GetObject("$this.IconOptions.Icon"), System.Drawing.Icon)
        Me.IconOptions.ShowIcon = False
        Me.KeyPreview = True
        Me.Name = "CancellationRequestsForm"
        Me.ProgramadorAutor = "Programador Ejemplo"
        Me.Text = "Envío de solicitudes de cancelación"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FormLayout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FormLayout.ResumeLayout(False)
        CType(Me.RequestsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RequestsGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FilterTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RootLayoutGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FilterLayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonLayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridLayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpacerLayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrailingSpacerItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PreviewLayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmailTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmailLayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents RunButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents MainPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents MainPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents FormLayout As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents FilterTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ApplyButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents RootLayoutGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents FilterLayoutItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ButtonLayoutItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents RequestsGrid As DevExpress.XtraGrid.GridControl
    Friend WithEvents RequestsGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents UuidColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RequestDateColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents IssuerNameColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents IssueDateColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TotalColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents StatusColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents IssuerEmailColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CancellationReasonColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridLayoutItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SpacerLayoutItem As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents TrailingSpacerItem As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents IssuerRfcColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents HiddenTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PreviewLayoutItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CloseButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ContactColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PreviewTextColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents EmailTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents EmailLayoutItem As DevExpress.XtraLayout.LayoutControlItem
End Class
