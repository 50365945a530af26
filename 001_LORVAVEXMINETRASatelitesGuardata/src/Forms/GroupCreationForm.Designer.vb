Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GroupCreationForm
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
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GroupCreationForm))
      Dim EditorButtonImageOptions1 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
      Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
      Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
      Dim SerializableAppearanceObject3 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
      Dim SerializableAppearanceObject4 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
      Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
      Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
      Me.SaveBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
      Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
      Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
      Me.PeriodoLabelControl = New DevExpress.XtraEditors.LabelControl()
      Me.AddSimpleButton = New DevExpress.XtraEditors.SimpleButton()
      Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
      Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
      Me.OrigenGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
      Me.RazonSocialEmisorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
      Me.RazonSocialReceptorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
      Me.SubtotalGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
      Me.IvaGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
      Me.TotalGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
      Me.UUIDGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
      Me.DeleteGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
      Me.DeleteRepositoryItemButtonEdit = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit()
      Me.MessageRepositoryItemMemoEdit = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
      Me.DescripcionMemoEdit = New DevExpress.XtraEditors.MemoEdit()
      Me.NombreTextEdit = New DevExpress.XtraEditors.LookUpEdit()
      Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
      Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
      Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
      Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
      Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
      Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
      Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
      Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
      CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.ClientPanel.SuspendLayout()
      CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.LayoutControl1.SuspendLayout()
      CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.DeleteRepositoryItemButtonEdit, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.MessageRepositoryItemMemoEdit, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.DescripcionMemoEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.NombreTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'RibbonControl
      '
      Me.RibbonControl.ExpandCollapseItem.Id = 0
      Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SaveBarButtonItem})
      Me.RibbonControl.LargeImages = Me.LargeImageCollection
      Me.RibbonControl.MaxItemId = 11
      Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
      Me.RibbonControl.Size = New System.Drawing.Size(780, 130)
      Me.RibbonControl.Toolbar.ShowCustomizeItem = False
      '
      'ClientPanel
      '
      Me.ClientPanel.Controls.Add(Me.LayoutControl1)
      Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
      Me.ClientPanel.Size = New System.Drawing.Size(780, 418)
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
      'RibbonPage1
      '
      Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
      Me.RibbonPage1.Name = "RibbonPage1"
      Me.RibbonPage1.Text = "Configuracion"
      '
      'RibbonPageGroup1
      '
      Me.RibbonPageGroup1.ItemLinks.Add(Me.SaveBarButtonItem)
      Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
      Me.RibbonPageGroup1.Text = "Herramientas"
      '
      'SaveBarButtonItem
      '
      Me.SaveBarButtonItem.Caption = "Guardar"
      Me.SaveBarButtonItem.Id = 9
      Me.SaveBarButtonItem.ImageOptions.LargeImageIndex = 0
      Me.SaveBarButtonItem.Name = "SaveBarButtonItem"
      '
      'LargeImageCollection
      '
      Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
      Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
      Me.LargeImageCollection.Images.SetKeyName(0, "Save.png")
      '
      'LayoutControl1
      '
      Me.LayoutControl1.Controls.Add(Me.PeriodoLabelControl)
      Me.LayoutControl1.Controls.Add(Me.AddSimpleButton)
      Me.LayoutControl1.Controls.Add(Me.GridControl1)
      Me.LayoutControl1.Controls.Add(Me.DescripcionMemoEdit)
      Me.LayoutControl1.Controls.Add(Me.NombreTextEdit)
      Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
      Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
      Me.LayoutControl1.Name = "LayoutControl1"
      Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
      Me.LayoutControl1.Root = Me.LayoutControlGroup1
      Me.LayoutControl1.Size = New System.Drawing.Size(780, 418)
      Me.LayoutControl1.TabIndex = 0
      Me.LayoutControl1.Text = "LayoutControl1"
      '
      'PeriodoLabelControl
      '
      Me.PeriodoLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.PeriodoLabelControl.Appearance.Options.UseFont = True
      Me.PeriodoLabelControl.Location = New System.Drawing.Point(12, 12)
      Me.PeriodoLabelControl.Name = "PeriodoLabelControl"
      Me.PeriodoLabelControl.Size = New System.Drawing.Size(226, 19)
      Me.PeriodoLabelControl.StyleController = Me.LayoutControl1
      Me.PeriodoLabelControl.TabIndex = 9
      Me.PeriodoLabelControl.Text = "Mes Proceso y Anio Proceso"
      '
      'AddSimpleButton
      '
      Me.AddSimpleButton.Location = New System.Drawing.Point(689, 35)
      Me.AddSimpleButton.Name = "AddSimpleButton"
      Me.AddSimpleButton.Size = New System.Drawing.Size(79, 22)
      Me.AddSimpleButton.StyleController = Me.LayoutControl1
      Me.AddSimpleButton.TabIndex = 8
      Me.AddSimpleButton.Text = "Nuevo Grupo"
      '
      'GridControl1
      '
      Me.GridControl1.Location = New System.Drawing.Point(12, 111)
      Me.GridControl1.MainView = Me.GridView1
      Me.GridControl1.MenuManager = Me.RibbonControl
      Me.GridControl1.Name = "GridControl1"
      Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.DeleteRepositoryItemButtonEdit, Me.MessageRepositoryItemMemoEdit})
      Me.GridControl1.Size = New System.Drawing.Size(756, 295)
      Me.GridControl1.TabIndex = 7
      Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
      '
      'GridView1
      '
      Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.OrigenGridColumn, Me.RazonSocialEmisorGridColumn, Me.RazonSocialReceptorGridColumn, Me.SubtotalGridColumn, Me.IvaGridColumn, Me.TotalGridColumn, Me.UUIDGridColumn, Me.DeleteGridColumn})
      Me.GridView1.GridControl = Me.GridControl1
      Me.GridView1.GroupCount = 1
      Me.GridView1.Name = "GridView1"
      Me.GridView1.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.OrigenGridColumn, DevExpress.Data.ColumnSortOrder.Ascending)})
      '
      'OrigenGridColumn
      '
      Me.OrigenGridColumn.Caption = "Origen"
      Me.OrigenGridColumn.FieldName = "Origen"
      Me.OrigenGridColumn.Name = "OrigenGridColumn"
      Me.OrigenGridColumn.OptionsColumn.AllowEdit = False
      Me.OrigenGridColumn.OptionsColumn.ReadOnly = True
      Me.OrigenGridColumn.Visible = True
      Me.OrigenGridColumn.VisibleIndex = 0
      '
      'RazonSocialEmisorGridColumn
      '
      Me.RazonSocialEmisorGridColumn.Caption = "Razon Social Emisor"
      Me.RazonSocialEmisorGridColumn.FieldName = "RazonSocialEmisor"
      Me.RazonSocialEmisorGridColumn.Name = "RazonSocialEmisorGridColumn"
      Me.RazonSocialEmisorGridColumn.OptionsColumn.AllowEdit = False
      Me.RazonSocialEmisorGridColumn.OptionsColumn.ReadOnly = True
      Me.RazonSocialEmisorGridColumn.Visible = True
      Me.RazonSocialEmisorGridColumn.VisibleIndex = 0
      Me.RazonSocialEmisorGridColumn.Width = 105
      '
      'RazonSocialReceptorGridColumn
      '
      Me.RazonSocialReceptorGridColumn.Caption = "Razon Social Receptor"
      Me.RazonSocialReceptorGridColumn.FieldName = "RazonSocialReceptor"
      Me.RazonSocialReceptorGridColumn.Name = "RazonSocialReceptorGridColumn"
      Me.RazonSocialReceptorGridColumn.OptionsColumn.AllowEdit = False
      Me.RazonSocialReceptorGridColumn.OptionsColumn.ReadOnly = True
      Me.RazonSocialReceptorGridColumn.Visible = True
      Me.RazonSocialReceptorGridColumn.VisibleIndex = 1
      Me.RazonSocialReceptorGridColumn.Width = 105
      '
      'SubtotalGridColumn
      '
      Me.SubtotalGridColumn.Caption = "Subtotal"
      Me.SubtotalGridColumn.DisplayFormat.FormatString = "C"
      Me.SubtotalGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
      Me.SubtotalGridColumn.FieldName = "Subtotal"
      Me.SubtotalGridColumn.Name = "SubtotalGridColumn"
      Me.SubtotalGridColumn.OptionsColumn.AllowEdit = False
      Me.SubtotalGridColumn.OptionsColumn.ReadOnly = True
      Me.SubtotalGridColumn.Visible = True
      Me.SubtotalGridColumn.VisibleIndex = 3
      Me.SubtotalGridColumn.Width = 104
      '
      'IvaGridColumn
      '
      Me.IvaGridColumn.Caption = "Iva"
      Me.IvaGridColumn.DisplayFormat.FormatString = "C"
      Me.IvaGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
      Me.IvaGridColumn.FieldName = "Iva"
      Me.IvaGridColumn.Name = "IvaGridColumn"
      Me.IvaGridColumn.OptionsColumn.AllowEdit = False
      Me.IvaGridColumn.OptionsColumn.ReadOnly = True
      Me.IvaGridColumn.Visible = True
      Me.IvaGridColumn.VisibleIndex = 4
      Me.IvaGridColumn.Width = 104
      '
      'TotalGridColumn
      '
      Me.TotalGridColumn.Caption = "Total"
      Me.TotalGridColumn.DisplayFormat.FormatString = "C"
      Me.TotalGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
      Me.TotalGridColumn.FieldName = "Total"
      Me.TotalGridColumn.Name = "TotalGridColumn"
      Me.TotalGridColumn.OptionsColumn.AllowEdit = False
      Me.TotalGridColumn.OptionsColumn.ReadOnly = True
      Me.TotalGridColumn.Visible = True
      Me.TotalGridColumn.VisibleIndex = 5
      Me.TotalGridColumn.Width = 104
      '
      'UUIDGridColumn
      '
      Me.UUIDGridColumn.Caption = "UUID"
      Me.UUIDGridColumn.FieldName = "uuid"
      Me.UUIDGridColumn.Name = "UUIDGridColumn"
      Me.UUIDGridColumn.OptionsColumn.AllowEdit = False
      Me.UUIDGridColumn.OptionsColumn.ReadOnly = True
      Me.UUIDGridColumn.Visible = True
      Me.UUIDGridColumn.VisibleIndex = 2
      Me.UUIDGridColumn.Width = 106
      '
      'DeleteGridColumn
      '
      Me.DeleteGridColumn.Caption = "Borrar"
      Me.DeleteGridColumn.ColumnEdit = Me.DeleteRepositoryItemButtonEdit
      Me.DeleteGridColumn.Name = "DeleteGridColumn"
      Me.DeleteGridColumn.Visible = True
      Me.DeleteGridColumn.VisibleIndex = 6
      Me.DeleteGridColumn.Width = 110
      '
      'DeleteRepositoryItemButtonEdit
      '
      Me.DeleteRepositoryItemButtonEdit.AutoHeight = False
      EditorButtonImageOptions1.Image = Global.LORVAVEX.MINETRA.Satelites.Guardata.My.Resources.Resources.Symbol_Delete_12x12
      Me.DeleteRepositoryItemButtonEdit.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, False, EditorButtonImageOptions1, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, SerializableAppearanceObject2, SerializableAppearanceObject3, SerializableAppearanceObject4, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.Default)})
      Me.DeleteRepositoryItemButtonEdit.Name = "DeleteRepositoryItemButtonEdit"
      Me.DeleteRepositoryItemButtonEdit.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
      '
      'MessageRepositoryItemMemoEdit
      '
      Me.MessageRepositoryItemMemoEdit.Name = "MessageRepositoryItemMemoEdit"
      '
      'DescripcionMemoEdit
      '
      Me.DescripcionMemoEdit.Location = New System.Drawing.Point(83, 61)
      Me.DescripcionMemoEdit.MenuManager = Me.RibbonControl
      Me.DescripcionMemoEdit.Name = "DescripcionMemoEdit"
      Me.DescripcionMemoEdit.Properties.ReadOnly = True
      Me.DescripcionMemoEdit.Size = New System.Drawing.Size(685, 36)
      Me.DescripcionMemoEdit.StyleController = Me.LayoutControl1
      Me.DescripcionMemoEdit.TabIndex = 6
      '
      'NombreTextEdit
      '
      Me.NombreTextEdit.Location = New System.Drawing.Point(83, 35)
      Me.NombreTextEdit.MenuManager = Me.RibbonControl
      Me.NombreTextEdit.Name = "NombreTextEdit"
      Me.NombreTextEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
      Me.NombreTextEdit.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
      Me.NombreTextEdit.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("Id", "Id"), New DevExpress.XtraEditors.Controls.LookUpColumnInfo("Nombre", "Nombre"), New DevExpress.XtraEditors.Controls.LookUpColumnInfo("Descripcion", "Descripción"), New DevExpress.XtraEditors.Controls.LookUpColumnInfo("MesGrupo", "MesGrupo"), New DevExpress.XtraEditors.Controls.LookUpColumnInfo("AnioGrupo", "AnioGrupo")})
      Me.NombreTextEdit.Properties.DisplayMember = "Nombre"
      Me.NombreTextEdit.Properties.NullText = ""
      Me.NombreTextEdit.Properties.ValueMember = "Id"
      Me.NombreTextEdit.Size = New System.Drawing.Size(562, 20)
      Me.NombreTextEdit.StyleController = Me.LayoutControl1
      Me.NombreTextEdit.TabIndex = 5
      '
      'LayoutControlGroup1
      '
      Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
      Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
      Me.LayoutControlGroup1.GroupBordersVisible = False
      Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem2, Me.LayoutControlItem1, Me.EmptySpaceItem1, Me.LayoutControlItem3, Me.LayoutControlItem4, Me.EmptySpaceItem2, Me.LayoutControlItem5})
      Me.LayoutControlGroup1.Name = "Root"
      Me.LayoutControlGroup1.Size = New System.Drawing.Size(780, 418)
      Me.LayoutControlGroup1.TextVisible = False
      '
      'LayoutControlItem2
      '
      Me.LayoutControlItem2.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.LayoutControlItem2.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
      Me.LayoutControlItem2.AppearanceItemCaption.Options.UseFont = True
      Me.LayoutControlItem2.AppearanceItemCaption.Options.UseForeColor = True
      Me.LayoutControlItem2.Control = Me.NombreTextEdit
      Me.LayoutControlItem2.CustomizationFormText = "Nombre:"
      Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 23)
      Me.LayoutControlItem2.Name = "LayoutControlItem2"
      Me.LayoutControlItem2.Size = New System.Drawing.Size(637, 26)
      Me.LayoutControlItem2.Text = "Nombre:"
      Me.LayoutControlItem2.TextSize = New System.Drawing.Size(68, 13)
      '
      'LayoutControlItem1
      '
      Me.LayoutControlItem1.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.LayoutControlItem1.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
      Me.LayoutControlItem1.AppearanceItemCaption.Options.UseFont = True
      Me.LayoutControlItem1.AppearanceItemCaption.Options.UseForeColor = True
      Me.LayoutControlItem1.Control = Me.DescripcionMemoEdit
      Me.LayoutControlItem1.CustomizationFormText = "Descripcion:"
      Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 49)
      Me.LayoutControlItem1.Name = "LayoutControlItem1"
      Me.LayoutControlItem1.Size = New System.Drawing.Size(760, 40)
      Me.LayoutControlItem1.Text = "Descripcion:"
      Me.LayoutControlItem1.TextSize = New System.Drawing.Size(68, 13)
      '
      'EmptySpaceItem1
      '
      Me.EmptySpaceItem1.AllowHotTrack = False
      Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
      Me.EmptySpaceItem1.Location = New System.Drawing.Point(0, 89)
      Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
      Me.EmptySpaceItem1.Size = New System.Drawing.Size(760, 10)
      Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
      '
      'LayoutControlItem3
      '
      Me.LayoutControlItem3.Control = Me.GridControl1
      Me.LayoutControlItem3.CustomizationFormText = "LayoutControlItem3"
      Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 99)
      Me.LayoutControlItem3.Name = "LayoutControlItem3"
      Me.LayoutControlItem3.Size = New System.Drawing.Size(760, 299)
      Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
      Me.LayoutControlItem3.TextVisible = False
      '
      'LayoutControlItem4
      '
      Me.LayoutControlItem4.Control = Me.AddSimpleButton
      Me.LayoutControlItem4.CustomizationFormText = "LayoutControlItem4"
      Me.LayoutControlItem4.Location = New System.Drawing.Point(677, 23)
      Me.LayoutControlItem4.Name = "LayoutControlItem4"
      Me.LayoutControlItem4.Size = New System.Drawing.Size(83, 26)
      Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
      Me.LayoutControlItem4.TextVisible = False
      '
      'EmptySpaceItem2
      '
      Me.EmptySpaceItem2.AllowHotTrack = False
      Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
      Me.EmptySpaceItem2.Location = New System.Drawing.Point(637, 23)
      Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
      Me.EmptySpaceItem2.Size = New System.Drawing.Size(40, 26)
      Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
      '
      'LayoutControlItem5
      '
      Me.LayoutControlItem5.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.LayoutControlItem5.AppearanceItemCaption.ForeColor = System.Drawing.Color.Black
      Me.LayoutControlItem5.AppearanceItemCaption.Options.UseFont = True
      Me.LayoutControlItem5.AppearanceItemCaption.Options.UseForeColor = True
      Me.LayoutControlItem5.Control = Me.PeriodoLabelControl
      Me.LayoutControlItem5.CustomizationFormText = "LayoutControlItem5"
      Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 0)
      Me.LayoutControlItem5.Name = "LayoutControlItem5"
      Me.LayoutControlItem5.Size = New System.Drawing.Size(760, 23)
      Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
      Me.LayoutControlItem5.TextVisible = False
      '
      'GroupCreationForm
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.ClientSize = New System.Drawing.Size(780, 579)
      Me.Name = "GroupCreationForm"
      Me.Text = "Configuración de grupos de comprobantes"
      CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ClientPanel.ResumeLayout(False)
      CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
      Me.LayoutControl1.ResumeLayout(False)
      CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.DeleteRepositoryItemButtonEdit, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.MessageRepositoryItemMemoEdit, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.DescripcionMemoEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.NombreTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)
      Me.PerformLayout()

    End Sub
  Friend WithEvents SaveBarButtonItem As DevExpress.XtraBars.BarButtonItem
  Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
  Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
  Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
  Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
  Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
  Friend WithEvents DescripcionMemoEdit As DevExpress.XtraEditors.MemoEdit
  Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
  Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
  Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
  Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
  Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
  Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
  Friend WithEvents OrigenGridColumn As DevExpress.XtraGrid.Columns.GridColumn
  Friend WithEvents RazonSocialEmisorGridColumn As DevExpress.XtraGrid.Columns.GridColumn
  Friend WithEvents RazonSocialReceptorGridColumn As DevExpress.XtraGrid.Columns.GridColumn
  Friend WithEvents SubtotalGridColumn As DevExpress.XtraGrid.Columns.GridColumn
  Friend WithEvents IvaGridColumn As DevExpress.XtraGrid.Columns.GridColumn
  Friend WithEvents TotalGridColumn As DevExpress.XtraGrid.Columns.GridColumn
  Friend WithEvents UUIDGridColumn As DevExpress.XtraGrid.Columns.GridColumn
  Friend WithEvents DeleteGridColumn As DevExpress.XtraGrid.Columns.GridColumn
  Friend WithEvents DeleteRepositoryItemButtonEdit As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
  Friend WithEvents AddSimpleButton As DevExpress.XtraEditors.SimpleButton
  Friend WithEvents NombreTextEdit As DevExpress.XtraEditors.LookUpEdit
  Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
  Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
  Friend WithEvents MessageRepositoryItemMemoEdit As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
  Friend WithEvents PeriodoLabelControl As DevExpress.XtraEditors.LabelControl
  Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
End Class
End Namespace
