<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ConnectionSettingsForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Obligatorio para el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConnectionSettingsForm))
        Me.RibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SaveItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.LayoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.ServerEdit = New DevExpress.XtraEditors.TextEdit()
        Me.DatabaseEdit = New DevExpress.XtraEditors.TextEdit()
        Me.UserEdit = New DevExpress.XtraEditors.TextEdit()
        Me.InstanceEdit = New DevExpress.XtraEditors.TextEdit()
        Me.PasswordEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ProviderCombo = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.SourceEdit = New DevExpress.XtraEditors.TextEdit()
        Me.TargetEdit = New DevExpress.XtraEditors.TextEdit()
        Me.BackupEdit = New DevExpress.XtraEditors.TextEdit()
        Me.SaveButton = New DevExpress.XtraEditors.SimpleButton()
        Me.TestButton = New DevExpress.XtraEditors.SimpleButton()
        Me.HiddenItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.RootGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.ConnectionGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.FieldsGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.ServerItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.DatabaseItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.UserItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.InstanceItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.PasswordItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ProviderItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TestButtonItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ButtonGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.ExtraGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.SourceItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TargetItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.BackupItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem = New DevExpress.XtraLayout.EmptySpaceItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl.SuspendLayout()
        CType(Me.ServerEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DatabaseEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InstanceEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PasswordEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProviderCombo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SourceEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TargetEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BackupEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HiddenItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RootGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ConnectionGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FieldsGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ServerItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DatabaseItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InstanceItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PasswordItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProviderItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TestButtonItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ExtraGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SourceItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TargetItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BackupItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SaveItem})
        Me.RibbonControl.LargeImages = Me.ImageCollection
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage})
        Me.RibbonControl.Size = New System.Drawing.Size(445, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(445, 418)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "Aceptar_16.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "Salvar_16_.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "Nuevo_16.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Formatear_16.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "Contraseña_16.png")
        '
        'RibbonPage
        '
        Me.RibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup})
        Me.RibbonPage.Name = "RibbonPage1"
        Me.RibbonPage.Text = "PACAS"
        '
        'RibbonPageGroup
        '
        Me.RibbonPageGroup.ItemLinks.Add(Me.SaveItem)
        Me.RibbonPageGroup.Name = "RibbonPageGroup_Esquema"
        Me.RibbonPageGroup.Text = "Base"
        '
        'SaveItem
        '
        Me.SaveItem.Caption = "Conectarse"
        Me.SaveItem.Id = 9
        Me.SaveItem.ImageOptions.LargeImageIndex = 0
        Me.SaveItem.Name = "Servidor_btn"
        '
        'ImageCollection
        '
        Me.ImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollection.ImageStream = CType(resources.GetObject("ImageCollection_Datos.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection.Images.SetKeyName(0, "Conectar.png")
        '
        'LayoutControl
        '
        Me.LayoutControl.Controls.Add(Me.ServerEdit)
        Me.LayoutControl.Controls.Add(Me.DatabaseEdit)
        Me.LayoutControl.Controls.Add(Me.UserEdit)
        Me.LayoutControl.Controls.Add(Me.InstanceEdit)
        Me.LayoutControl.Controls.Add(Me.PasswordEdit)
        Me.LayoutControl.Controls.Add(Me.ProviderCombo)
        Me.LayoutControl.Controls.Add(Me.SourceEdit)
        Me.LayoutControl.Controls.Add(Me.TargetEdit)
        Me.LayoutControl.Controls.Add(Me.BackupEdit)
        Me.LayoutControl.Controls.Add(Me.SaveButton)
        Me.LayoutControl.Controls.Add(Me.TestButton)
        Me.LayoutControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl.HiddenItems.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.HiddenItem})
        Me.LayoutControl.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl.Name = "LayoutControl1"
        Me.LayoutControl.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(568, 305, 650, 400)
        Me.LayoutControl.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl.Root = Me.RootGroup
        Me.LayoutControl.Size = New System.Drawing.Size(445, 418)
        Me.LayoutControl.TabIndex = 0
        Me.LayoutControl.Text = "LayoutControl1"
        '
        'ServerEdit
        '
        Me.ServerEdit.Location = New System.Drawing.Point(149, 52)
        Me.ServerEdit.Name = "User_txt"
        Me.ServerEdit.Size = New System.Drawing.Size(262, 20)
        Me.ServerEdit.StyleController = Me.LayoutControl
        Me.ServerEdit.TabIndex = 4
        '
        'DatabaseEdit
        '
        Me.DatabaseEdit.Location = New System.Drawing.Point(149, 100)
        Me.DatabaseEdit.Name = "Contraseña_txt"
        Me.DatabaseEdit.Size = New System.Drawing.Size(262, 20)
        Me.DatabaseEdit.StyleController = Me.LayoutControl
        Me.DatabaseEdit.TabIndex = 6
        '
        'UserEdit
        '
        Me.UserEdit.Location = New System.Drawing.Point(149, 124)
        Me.UserEdit.Name = "Base_txt"
        Me.UserEdit.Size = New System.Drawing.Size(262, 20)
        Me.UserEdit.StyleController = Me.LayoutControl
        Me.UserEdit.TabIndex = 7
        '
        'InstanceEdit
        '
        Me.InstanceEdit.Location = New System.Drawing.Point(149, 148)
        Me.InstanceEdit.Name = "Puerto_txt"
        Me.InstanceEdit.Size = New System.Drawing.Size(262, 20)
        Me.InstanceEdit.StyleController = Me.LayoutControl
        Me.InstanceEdit.TabIndex = 8
        '
        'PasswordEdit
        '
        Me.PasswordEdit.Location = New System.Drawing.Point(149, 172)
        Me.PasswordEdit.Name = "Servidor_txt"
        Me.PasswordEdit.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordEdit.Size = New System.Drawing.Size(262, 20)
        Me.PasswordEdit.StyleController = Me.LayoutControl
        Me.PasswordEdit.TabIndex = 9
        '
        'ProviderCombo
        '
        Me.ProviderCombo.Location = New System.Drawing.Point(149, 76)
        Me.ProviderCombo.Name = "Tipo_servidoor"
        Me.ProviderCombo.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ProviderCombo.Properties.Items.AddRange(New Object() {"SQLServer", "MySQL", "Oracle"})
        Me.ProviderCombo.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.ProviderCombo.Size = New System.Drawing.Size(262, 20)
        Me.ProviderCombo.StyleController = Me.LayoutControl
        Me.ProviderCombo.TabIndex = 5
        '
        'SourceEdit
        '
        Me.SourceEdit.Location = New System.Drawing.Point(149, 284)
        Me.SourceEdit.Name = "Texto_txt"
        Me.SourceEdit.Size = New System.Drawing.Size(262, 20)
        Me.SourceEdit.StyleController = Me.LayoutControl
        Me.SourceEdit.TabIndex = 4
        '
        'TargetEdit
        '
        Me.TargetEdit.Location = New System.Drawing.Point(149, 308)
        Me.TargetEdit.Name = "Configuracion_txt"
        Me.TargetEdit.Size = New System.Drawing.Size(262, 20)
        Me.TargetEdit.StyleController = Me.LayoutControl
        Me.TargetEdit.TabIndex = 6
        '
        'BackupEdit
        '
        Me.BackupEdit.Location = New System.Drawing.Point(149, 332)
        Me.BackupEdit.Name = "Archivo_txt"
        Me.BackupEdit.Size = New System.Drawing.Size(262, 20)
        Me.BackupEdit.StyleController = Me.LayoutControl
        Me.BackupEdit.TabIndex = 7
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(24, 206)
        Me.SaveButton.Name = "Fecha_txt"
        Me.SaveButton.Size = New System.Drawing.Size(397, 22)
        Me.SaveButton.StyleController = Me.LayoutControl
        Me.SaveButton.TabIndex = 10
        Me.SaveButton.Text = "Fecha_txt"
        '
        'TestButton
        '
        Me.TestButton.Location = New System.Drawing.Point(24, 366)
        Me.TestButton.Name = "Salvar_btn"
        Me.TestButton.Size = New System.Drawing.Size(380, 22)
        Me.TestButton.StyleController = Me.LayoutControl
        Me.TestButton.TabIndex = 11
        Me.TestButton.Text = "Aceptar Datos"
        '
        'HiddenItem
        '
        Me.HiddenItem.Control = Me.TestButton
        Me.HiddenItem.Location = New System.Drawing.Point(0, 92)
        Me.HiddenItem.Name = "LayoutControlItem26"
        Me.HiddenItem.Size = New System.Drawing.Size(384, 26)
        Me.HiddenItem.TextSize = New System.Drawing.Size(0, 0)
        Me.HiddenItem.TextVisible = False
        '
        'RootGroup
        '
        Me.RootGroup.AppearanceItemCaption.ForeColor = System.Drawing.Color.Black
        Me.RootGroup.AppearanceItemCaption.Options.UseForeColor = True
        Me.RootGroup.CustomizationFormText = "Datos_lay"
        Me.RootGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.RootGroup.GroupBordersVisible = False
        Me.RootGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ConnectionGroup, Me.ButtonGroup, Me.EmptySpaceItem})
        Me.RootGroup.Name = "Datos_lay"
        Me.RootGroup.Size = New System.Drawing.Size(445, 418)
        Me.RootGroup.Text = "Datos_lay"
        Me.RootGroup.TextVisible = False
        '
        'ConnectionGroup
        '
        Me.ConnectionGroup.CustomizationFormText = "Datos del Servidor"
        Me.ConnectionGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.FieldsGroup, Me.TestButtonItem})
        Me.ConnectionGroup.Location = New System.Drawing.Point(0, 0)
        Me.ConnectionGroup.Name = "servidor_lay"
        Me.ConnectionGroup.Size = New System.Drawing.Size(425, 232)
        Me.ConnectionGroup.Text = "Datos del Servidor"
        '
        'FieldsGroup
        '
        Me.FieldsGroup.CustomizationFormText = "Datos"
        Me.FieldsGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.FieldsGroup.GroupBordersVisible = False
        Me.FieldsGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ServerItem, Me.DatabaseItem, Me.UserItem, Me.InstanceItem, Me.PasswordItem, Me.ProviderItem})
        Me.FieldsGroup.Location = New System.Drawing.Point(0, 0)
        Me.FieldsGroup.Name = "Struct_lay"
        Me.FieldsGroup.Size = New System.Drawing.Size(401, 164)
        Me.FieldsGroup.Spacing = New DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0)
        Me.FieldsGroup.Text = "Datos"
        Me.FieldsGroup.TextVisible = False
        '
        'ServerItem
        '
        Me.ServerItem.Control = Me.ServerEdit
        Me.ServerItem.CustomizationFormText = "Tipo_lay"
        Me.ServerItem.Location = New System.Drawing.Point(0, 0)
        Me.ServerItem.Name = "Tipo_lay"
        Me.ServerItem.Size = New System.Drawing.Size(381, 24)
        Me.ServerItem.Text = "Tipo_lay"
        Me.ServerItem.TextSize = New System.Drawing.Size(112, 13)
        '
        'DatabaseItem
        '
        Me.DatabaseItem.Control = Me.DatabaseEdit
        Me.DatabaseItem.CustomizationFormText = "Servidor_lay"
        Me.DatabaseItem.Location = New System.Drawing.Point(0, 48)
        Me.DatabaseItem.Name = "Servidor_lay"
        Me.DatabaseItem.Size = New System.Drawing.Size(381, 24)
        Me.DatabaseItem.Text = "Servidor_lay"
        Me.DatabaseItem.TextSize = New System.Drawing.Size(112, 13)
        '
        'UserItem
        '
        Me.UserItem.Control = Me.UserEdit
        Me.UserItem.CustomizationFormText = "Puerto_lay"
        Me.UserItem.Location = New System.Drawing.Point(0, 72)
        Me.UserItem.Name = "Puerto_lay"
        Me.UserItem.Size = New System.Drawing.Size(381, 24)
        Me.UserItem.Text = "Puerto_lay"
        Me.UserItem.TextSize = New System.Drawing.Size(112, 13)
        '
        'InstanceItem
        '
        Me.InstanceItem.Control = Me.InstanceEdit
        Me.InstanceItem.CustomizationFormText = "Base_lay"
        Me.InstanceItem.Location = New System.Drawing.Point(0, 96)
        Me.InstanceItem.Name = "Base_lay"
        Me.InstanceItem.Size = New System.Drawing.Size(381, 24)
        Me.InstanceItem.Text = "Base_lay"
        Me.InstanceItem.TextSize = New System.Drawing.Size(112, 13)
        '
        'PasswordItem
        '
        Me.PasswordItem.Control = Me.PasswordEdit
        Me.PasswordItem.CustomizationFormText = "User_lay"
        Me.PasswordItem.Location = New System.Drawing.Point(0, 120)
        Me.PasswordItem.Name = "User_lay"
        Me.PasswordItem.Size = New System.Drawing.Size(381, 24)
        Me.PasswordItem.Text = "User_lay"
        Me.PasswordItem.TextSize = New System.Drawing.Size(112, 13)
        '
        'ProviderItem
        '
        Me.ProviderItem.Control = Me.ProviderCombo
        Me.ProviderItem.CustomizationFormText = "Contraseña_lay"
        Me.ProviderItem.Location = New System.Drawing.Point(0, 24)
        Me.ProviderItem.Name = "Contraseña_lay"
        Me.ProviderItem.Size = New System.Drawing.Size(381, 24)
        Me.ProviderItem.Text = "Contraseña_lay"
        Me.ProviderItem.TextSize = New System.Drawing.Size(112, 13)
        '
        'TestButtonItem
        '
        Me.TestButtonItem.Control = Me.SaveButton
        Me.TestButtonItem.Location = New System.Drawing.Point(0, 164)
        Me.TestButtonItem.Name = "Salvar_lay"
        Me.TestButtonItem.Size = New System.Drawing.Size(401, 26)
        Me.TestButtonItem.TextSize = New System.Drawing.Size(0, 0)
        Me.TestButtonItem.TextVisible = False
        '
        'ButtonGroup
        '
        Me.ButtonGroup.CustomizationFormText = "Datos del Texto"
        Me.ButtonGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ExtraGroup})
        Me.ButtonGroup.Location = New System.Drawing.Point(0, 232)
        Me.ButtonGroup.Name = "LayoutControlGroup2"
        Me.ButtonGroup.Size = New System.Drawing.Size(425, 134)
        Me.ButtonGroup.Text = "Datos del Texto"
        '
        'ExtraGroup
        '
        Me.ExtraGroup.CustomizationFormText = "Datos"
        Me.ExtraGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.ExtraGroup.GroupBordersVisible = False
        Me.ExtraGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.SourceItem, Me.TargetItem, Me.BackupItem})
        Me.ExtraGroup.Location = New System.Drawing.Point(0, 0)
        Me.ExtraGroup.Name = "LayoutControlGroup3"
        Me.ExtraGroup.Size = New System.Drawing.Size(401, 92)
        Me.ExtraGroup.Spacing = New DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0)
        Me.ExtraGroup.Text = "Datos"
        Me.ExtraGroup.TextVisible = False
        '
        'SourceItem
        '
        Me.SourceItem.Control = Me.SourceEdit
        Me.SourceItem.CustomizationFormText = "Fecha_lay"
        Me.SourceItem.Location = New System.Drawing.Point(0, 0)
        Me.SourceItem.Name = "Fecha_lay"
        Me.SourceItem.Size = New System.Drawing.Size(381, 24)
        Me.SourceItem.Text = "Fecha_lay"
        Me.SourceItem.TextSize = New System.Drawing.Size(112, 13)
        '
        'TargetItem
        '
        Me.TargetItem.Control = Me.TargetEdit
        Me.TargetItem.CustomizationFormText = "Archivo_lay"
        Me.TargetItem.Location = New System.Drawing.Point(0, 24)
        Me.TargetItem.Name = "Archivo_lay"
        Me.TargetItem.Size = New System.Drawing.Size(381, 24)
        Me.TargetItem.Text = "Archivo_lay"
        Me.TargetItem.TextSize = New System.Drawing.Size(112, 13)
        '
        'BackupItem
        '
        Me.BackupItem.Control = Me.BackupEdit
        Me.BackupItem.CustomizationFormText = "Configuracion_lay"
        Me.BackupItem.Location = New System.Drawing.Point(0, 48)
        Me.BackupItem.Name = "Configuracion_lay"
        Me.BackupItem.Size = New System.Drawing.Size(381, 24)
        Me.BackupItem.Text = "Configuracion_lay"
        Me.BackupItem.TextSize = New System.Drawing.Size(112, 13)
        Me.BackupItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'EmptySpaceItem
        '
        Me.EmptySpaceItem.AllowHotTrack = False
        Me.EmptySpaceItem.CustomizationFormText = "Esteba2"
        Me.EmptySpaceItem.Location = New System.Drawing.Point(0, 366)
        Me.EmptySpaceItem.Name = "Esteba2"
        Me.EmptySpaceItem.Size = New System.Drawing.Size(425, 32)
        Me.EmptySpaceItem.TextSize = New System.Drawing.Size(0, 0)
        '
        'ConnectionSettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(445, 579)
        Me.IsMdiContainer = True
        Me.Name = "ConnectionSettingsForm"
        Me.Text = "Conexión con el servidor (Importar TH)"
        Me.Controls.SetChildIndex(Me.RibbonControl, 0)
        Me.Controls.SetChildIndex(Me.ClientPanel, 0)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl.ResumeLayout(False)
        CType(Me.ServerEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DatabaseEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InstanceEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PasswordEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProviderCombo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SourceEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TargetEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BackupEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HiddenItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RootGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ConnectionGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FieldsGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ServerItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DatabaseItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InstanceItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PasswordItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProviderItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TestButtonItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ExtraGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SourceItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TargetItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BackupItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents SaveItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents RibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents LayoutControl As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents RootGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ConnectionGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ButtonGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents EmptySpaceItem As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents ServerEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents DatabaseEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents UserEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents InstanceEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents PasswordEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ProviderCombo As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents FieldsGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ServerItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents DatabaseItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents UserItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents InstanceItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents PasswordItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ProviderItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SourceEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TargetEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents BackupEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents SaveButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents TestButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents TestButtonItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ExtraGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents SourceItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents TargetItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents BackupItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents HiddenItem As DevExpress.XtraLayout.LayoutControlItem
End Class
