<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainMenuForm
    Inherits LORVAVEX.MINETRA.WinForms.MinetraMainMenuRibbonMDIForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainMenuForm))
        Me.ChangePasswordButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ProgramInfoButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ExitBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.UserShortcutNavBar = New DevExpress.XtraNavBar.NavBarControl()
        Me.ShortcutGroup = New DevExpress.XtraNavBar.NavBarGroup()
        Me.AddShortcutGroup = New DevExpress.XtraNavBar.NavBarGroup()
        Me.AddShortcutItem = New DevExpress.XtraNavBar.NavBarItem()
        Me.GroupContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NewShortcutMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ItemContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OpenShortcutMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteShortcutMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShortcutMenuSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.PropertiesShortcutMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RibbonContextMenu = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.SettingsSubItem = New DevExpress.XtraBars.BarSubItem()
        Me.AlertsControl = New LORVAVEX.MINETRA.WinForms.eBook.Controls.CTRL_Alertas()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainApplicationMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserShortcutNavBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupContextMenu.SuspendLayout()
        Me.ItemContextMenu.SuspendLayout()
        CType(Me.RibbonContextMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonDropDownControl = Me.MainApplicationMenu
        Me.RibbonControl.ApplicationButtonImageOptions.Image = CType(resources.GetObject(ResourceStrings.GetString(589885149)), System.Drawing.Image)
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.ChangePasswordButton, Me.ProgramInfoButton, Me.ExitBarButtonItem, Me.SettingsSubItem})
        Me.RibbonControl.MaxItemId = 57
        Me.RibbonControl.SetPopupContextMenu(Me.RibbonControl, Me.RibbonContextMenu)
        Me.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Left
        Me.RibbonControl.SearchEditItem.EditWidth = 150
        Me.RibbonControl.SearchEditItem.Id = -5000
        Me.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        Me.RibbonControl.Size = New System.Drawing.Size(902, 58)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'LargeImage
        '
        Me.LargeImage.ImageStream = CType(resources.GetObject(ResourceStrings.GetString(589883653)), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImage.Images.SetKeyName(0, ResourceStrings.GetString(589883688))
        Me.LargeImage.Images.SetKeyName(1, ResourceStrings.GetString(589883722))
        Me.LargeImage.Images.SetKeyName(2, ResourceStrings.GetString(589883750))
        Me.LargeImage.Images.SetKeyName(3, ResourceStrings.GetString(589883778))
        Me.LargeImage.Images.SetKeyName(4, ResourceStrings.GetString(589883810))
        Me.LargeImage.Images.SetKeyName(5, ResourceStrings.GetString(589883841))
        Me.LargeImage.Images.SetKeyName(6, ResourceStrings.GetString(589883890))
        Me.LargeImage.Images.SetKeyName(7, ResourceStrings.GetString(589883420))
        Me.LargeImage.Images.SetKeyName(8, ResourceStrings.GetString(589883431))
        Me.LargeImage.Images.SetKeyName(9, ResourceStrings.GetString(589883444))
        Me.LargeImage.Images.SetKeyName(10, ResourceStrings.GetString(589883481))
        Me.LargeImage.Images.SetKeyName(11, ResourceStrings.GetString(589883488))
        Me.LargeImage.Images.SetKeyName(12, ResourceStrings.GetString(589883521))
        Me.LargeImage.Images.SetKeyName(13, ResourceStrings.GetString(589883558))
        Me.LargeImage.Images.SetKeyName(14, ResourceStrings.GetString(589883593))
        Me.LargeImage.Images.SetKeyName(15, ResourceStrings.GetString(589883629))
        Me.LargeImage.Images.SetKeyName(16, ResourceStrings.GetString(589884165))
        Me.LargeImage.Images.SetKeyName(17, ResourceStrings.GetString(589884204))
        Me.LargeImage.Images.SetKeyName(18, ResourceStrings.GetString(589884216))
        Me.LargeImage.Images.SetKeyName(19, ResourceStrings.GetString(589884231))
        Me.LargeImage.Images.SetKeyName(20, ResourceStrings.GetString(589884242))
        Me.LargeImage.Images.SetKeyName(21, ResourceStrings.GetString(589884287))
        Me.LargeImage.Images.SetKeyName(22, ResourceStrings.GetString(589884299))
        Me.LargeImage.Images.SetKeyName(23, ResourceStrings.GetString(589884309))
        Me.LargeImage.Images.SetKeyName(24, ResourceStrings.GetString(589884321))
        Me.LargeImage.Images.SetKeyName(25, ResourceStrings.GetString(589884364))
        Me.LargeImage.Images.SetKeyName(26, ResourceStrings.GetString(589884377))
        Me.LargeImage.Images.SetKeyName(27, ResourceStrings.GetString(589884394))
        Me.LargeImage.Images.SetKeyName(28, ResourceStrings.GetString(589883913))
        Me.LargeImage.Images.SetKeyName(29, ResourceStrings.GetString(589883923))
        Me.LargeImage.Images.SetKeyName(30, ResourceStrings.GetString(589883938))
        Me.LargeImage.Images.SetKeyName(31, ResourceStrings.GetString(589883953))
        '
        'SmallImageStatus
        '
        Me.SmallImageStatus.ImageStream = CType(resources.GetObject(ResourceStrings.GetString(589883968)), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageStatus.Images.SetKeyName(0, ResourceStrings.GetString(589884029))
        Me.SmallImageStatus.Images.SetKeyName(1, ResourceStrings.GetString(589883431))
        Me.SmallImageStatus.Images.SetKeyName(2, ResourceStrings.GetString(589884038))
        Me.SmallImageStatus.Images.SetKeyName(3, ResourceStrings.GetString(589884053))
        Me.SmallImageStatus.Images.SetKeyName(4, ResourceStrings.GetString(589884064))
        Me.SmallImageStatus.Images.SetKeyName(5, ResourceStrings.GetString(589884097))
        Me.SmallImageStatus.Images.SetKeyName(6, ResourceStrings.GetString(589884138))
        Me.SmallImageStatus.Images.SetKeyName(7, ResourceStrings.GetString(589884377))
        Me.SmallImageStatus.Images.SetKeyName(8, ResourceStrings.GetString(589884394))
        Me.SmallImageStatus.Images.SetKeyName(9, ResourceStrings.GetString(589883913))
        Me.SmallImageStatus.Images.SetKeyName(10, ResourceStrings.GetString(589883923))
        Me.SmallImageStatus.Images.SetKeyName(11, ResourceStrings.GetString(589883938))
        Me.SmallImageStatus.Images.SetKeyName(12, ResourceStrings.GetString(589883953))
        '
        'XtraMinetraToolBar1
        '
        Me.XtraMinetraToolBar1.Location = New System.Drawing.Point(855, 58)
        Me.XtraMinetraToolBar1.Size = New System.Drawing.Size(47, 342)
        '
        'MainApplicationMenu
        '
        Me.MainApplicationMenu.ItemLinks.Add(Me.SettingsSubItem)
        '
        'ChangePasswordButton
        '
        Me.ChangePasswordButton.Caption = ResourceStrings.GetString(589884155)
        Me.ChangePasswordButton.Description = ResourceStrings.GetString(589882654)
        Me.ChangePasswordButton.Id = 49
        Me.ChangePasswordButton.ImageOptions.LargeImageIndex = 24
        Me.ChangePasswordButton.Name = ResourceStrings.GetString(589882749)
        '
        'ProgramInfoButton
        '
        Me.ProgramInfoButton.Caption = ResourceStrings.GetString(589882779)
        Me.ProgramInfoButton.Description = ResourceStrings.GetString(589882809)
        Me.ProgramInfoButton.Id = 50
        Me.ProgramInfoButton.ImageOptions.LargeImageIndex = 22
        Me.ProgramInfoButton.Name = ResourceStrings.GetString(589882374)
        '
        'ExitBarButtonItem
        '
        Me.ExitBarButtonItem.Caption = ResourceStrings.GetString(589882407)
        Me.ExitBarButtonItem.Description = ResourceStrings.GetString(589882423)
        Me.ExitBarButtonItem.Id = 51
        Me.ExitBarButtonItem.ImageOptions.LargeImageIndex = 18
        Me.ExitBarButtonItem.Name = ResourceStrings.GetString(589882477)
        '
        'UserShortcutNavBar
        '
        Me.UserShortcutNavBar.ActiveGroup = Me.ShortcutGroup
        Me.UserShortcutNavBar.ContentButtonHint = Nothing
        Me.UserShortcutNavBar.Dock = System.Windows.Forms.DockStyle.Left
        Me.UserShortcutNavBar.Groups.AddRange(New DevExpress.XtraNavBar.NavBarGroup() {Me.ShortcutGroup, Me.AddShortcutGroup})
        Me.UserShortcutNavBar.Items.AddRange(New DevExpress.XtraNavBar.NavBarItem() {Me.AddShortcutItem})
        Me.UserShortcutNavBar.LargeImages = Me.LargeImage
        Me.UserShortcutNavBar.Location = New System.Drawing.Point(0, 58)
        Me.UserShortcutNavBar.Name = ResourceStrings.GetString(589882485)
        Me.UserShortcutNavBar.OptionsNavPane.ExpandButtonMode = DevExpress.Utils.Controls.ExpandButtonMode.Inverted
        Me.UserShortcutNavBar.OptionsNavPane.ExpandedWidth = 140
        Me.UserShortcutNavBar.OptionsNavPane.NavPaneState = DevExpress.XtraNavBar.NavPaneState.Collapsed
        Me.UserShortcutNavBar.PaintStyleKind = DevExpress.XtraNavBar.NavBarViewKind.NavigationPane
        Me.UserShortcutNavBar.Size = New System.Drawing.Size(35, 342)
        Me.UserShortcutNavBar.SmallImages = Me.SmallImageStatus
        Me.UserShortcutNavBar.TabIndex = 11
        Me.UserShortcutNavBar.Text = ResourceStrings.GetString(589882517)
        '
        'ShortcutGroup
        '
        Me.ShortcutGroup.Caption = ResourceStrings.GetString(589882517)
        Me.ShortcutGroup.Expanded = True
        Me.ShortcutGroup.GroupStyle = DevExpress.XtraNavBar.NavBarGroupStyle.SmallIconsList
        Me.ShortcutGroup.ImageOptions.LargeImageIndex = 26
        Me.ShortcutGroup.ImageOptions.SmallImageIndex = 7
        Me.ShortcutGroup.Name = ResourceStrings.GetString(589882558)
        '
        'AddShortcutGroup
        '
        Me.AddShortcutGroup.Caption = ResourceStrings.GetString(589882560)
        Me.AddShortcutGroup.GroupStyle = DevExpress.XtraNavBar.NavBarGroupStyle.SmallIconsList
        Me.AddShortcutGroup.Hint = ResourceStrings.GetString(589882619)
        Me.AddShortcutGroup.ImageOptions.LargeImageIndex = 27
        Me.AddShortcutGroup.ImageOptions.SmallImageIndex = 8
        Me.AddShortcutGroup.ItemLinks.AddRange(New DevExpress.XtraNavBar.NavBarItemLink() {New DevExpress.XtraNavBar.NavBarItemLink(Me.AddShortcutItem)})
        Me.AddShortcutGroup.Name = ResourceStrings.GetString(589883183)
        '
        'AddShortcutItem
        '
        Me.AddShortcutItem.Caption = ResourceStrings.GetString(589883208)
        Me.AddShortcutItem.Hint = ResourceStrings.GetString(589883243)
        Me.AddShortcutItem.ImageOptions.LargeImageIndex = 28
        Me.AddShortcutItem.ImageOptions.SmallImageIndex = 9
        Me.AddShortcutItem.Name = ResourceStrings.GetString(589883269)
        '
        'GroupContextMenu
        '
        Me.GroupContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewShortcutMenuItem})
        Me.GroupContextMenu.Name = ResourceStrings.GetString(589883305)
        Me.GroupContextMenu.Size = New System.Drawing.Size(192, 26)
        '
        'NewShortcutMenuItem
        '
        Me.NewShortcutMenuItem.Name = ResourceStrings.GetString(589883335)
        Me.NewShortcutMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.NewShortcutMenuItem.Text = ResourceStrings.GetString(589883389)
        '
        'ItemContextMenu
        '
        Me.ItemContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenShortcutMenuItem, Me.DeleteShortcutMenuItem, Me.ShortcutMenuSeparator, Me.PropertiesShortcutMenuItem})
        Me.ItemContextMenu.Name = ResourceStrings.GetString(589882882)
        Me.ItemContextMenu.Size = New System.Drawing.Size(140, 76)
        '
        'OpenShortcutMenuItem
        '
        Me.OpenShortcutMenuItem.Name = ResourceStrings.GetString(589882943)
        Me.OpenShortcutMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.OpenShortcutMenuItem.Text = ResourceStrings.GetString(589882946)
        '
        'DeleteShortcutMenuItem
        '
        Me.DeleteShortcutMenuItem.Name = ResourceStrings.GetString(589882966)
        Me.DeleteShortcutMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.DeleteShortcutMenuItem.Text = ResourceStrings.GetString(589883000)
        '
        'ShortcutMenuSeparator
        '
        Me.ShortcutMenuSeparator.Name = ResourceStrings.GetString(589883019)
        Me.ShortcutMenuSeparator.Size = New System.Drawing.Size(136, 6)
        '
        'PropertiesShortcutMenuItem
        '
        Me.PropertiesShortcutMenuItem.Name = ResourceStrings.GetString(589883026)
        Me.PropertiesShortcutMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.PropertiesShortcutMenuItem.Text = ResourceStrings.GetString(589883087)
        '
        'RibbonContextMenu
        '
        Me.RibbonContextMenu.ItemLinks.Add(Me.ExitBarButtonItem)
        Me.RibbonContextMenu.Name = ResourceStrings.GetString(589883101)
        Me.RibbonContextMenu.Ribbon = Me.RibbonControl
        '
        'SettingsSubItem
        '
        Me.SettingsSubItem.Caption = ResourceStrings.GetString(589883111)
        Me.SettingsSubItem.Id = 54
        Me.SettingsSubItem.ImageOptions.ImageIndex = 11
        Me.SettingsSubItem.ImageOptions.LargeImageIndex = 25
        Me.SettingsSubItem.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.ChangePasswordButton), New DevExpress.XtraBars.LinkPersistInfo(Me.ProgramInfoButton)})
        Me.SettingsSubItem.Name = ResourceStrings.GetString(589883121)
        '
        'AlertsControl
        '
        Me.AlertsControl.Alertas = Nothing
        Me.AlertsControl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AlertsControl.Location = New System.Drawing.Point(607, 207)
        Me.AlertsControl.Name = ResourceStrings.GetString(589881621)
        Me.AlertsControl.Size = New System.Drawing.Size(242, 153)
        Me.AlertsControl.TabIndex = 12
        Me.AlertsControl.Visible = False
        '
        'MainMenuForm
        '
        Me.Appearance.Image = CType(resources.GetObject(ResourceStrings.GetString(589881633)), System.Drawing.Image)
        Me.Appearance.Options.UseImage = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(902, 420)
        Me.Controls.Add(Me.AlertsControl)
        Me.Controls.Add(Me.UserShortcutNavBar)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.IconOptions.Icon = CType(resources.GetObject(ResourceStrings.GetString(589881695)), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = ResourceStrings.GetString(589881725)
        Me.Text = ResourceStrings.GetString(589881740)
        Me.Controls.SetChildIndex(Me.RibbonControl, 0)
        Me.Controls.SetChildIndex(Me.XtraMinetraToolBar1, 0)
        Me.Controls.SetChildIndex(Me.UserShortcutNavBar, 0)
        Me.Controls.SetChildIndex(Me.AlertsControl, 0)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainApplicationMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserShortcutNavBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupContextMenu.ResumeLayout(False)
        Me.ItemContextMenu.ResumeLayout(False)
        CType(Me.RibbonContextMenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ChangePasswordButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ProgramInfoButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ExitBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents UserShortcutNavBar As DevExpress.XtraNavBar.NavBarControl
    Friend WithEvents ShortcutGroup As DevExpress.XtraNavBar.NavBarGroup
    Friend WithEvents AddShortcutGroup As DevExpress.XtraNavBar.NavBarGroup
    Friend WithEvents AddShortcutItem As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents GroupContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents NewShortcutMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents OpenShortcutMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteShortcutMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShortcutMenuSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PropertiesShortcutMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RibbonContextMenu As DevExpress.XtraBars.PopupMenu
    Friend WithEvents SettingsSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents AlertsControl As LORVAVEX.MINETRA.WinForms.eBook.Controls.CTRL_Alertas
End Class
