<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EmailSettingsForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim SuperToolTip13 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem107 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem14 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem108 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip14 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem109 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem15 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem110 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip15 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem111 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem16 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem112 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip16 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem113 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem17 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem114 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip17 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem115 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem18 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem116 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip18 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem117 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem19 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem118 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip19 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem119 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem20 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem120 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EmailSettingsForm))
        Me.MainPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.MainPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SaveButton = New DevExpress.XtraBars.BarButtonItem()
        Me.MainLayout = New DevExpress.XtraLayout.LayoutControl()
        Me.SendTestButton = New DevExpress.XtraEditors.SimpleButton()
        Me.LoginTextBox = New DevExpress.XtraEditors.TextEdit()
        Me.SslCheckBox = New DevExpress.XtraEditors.CheckEdit()
        Me.PortTextBox = New DevExpress.XtraEditors.TextEdit()
        Me.PasswordTextBox = New DevExpress.XtraEditors.TextEdit()
        Me.ServerTextBox = New DevExpress.XtraEditors.TextEdit()
        Me.RootGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.ServerItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.PasswordItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.PortItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LoginItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SslItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SendButtonItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SmallImages = New DevExpress.Utils.ImageCollection(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainLayout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainLayout.SuspendLayout()
        CType(Me.LoginTextBox.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SslCheckBox.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PortTextBox.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PasswordTextBox.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ServerTextBox.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RootGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ServerItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PasswordItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PortItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LoginItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SslItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SendButtonItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImages, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SaveButton})
        Me.RibbonControl.LargeImages = Me.SmallImages
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.MainPage})
        Me.RibbonControl.Size = New System.Drawing.Size(455, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.MainLayout)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(455, 116)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "Advertencia.BMP")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "Cancelar.BMP")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "ExportFile.BMP")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Operacion_Correcta.BMP")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "OutLook.BMP")
        '
        'MainPage
        '
        Me.MainPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.MainPageGroup})
        Me.MainPage.Name = "RibbonPage1"
        Me.MainPage.Text = "ConfiguraciónENCRYPT"
        '
        'MainPageGroup
        '
        Me.MainPageGroup.ItemLinks.Add(Me.SaveButton)
        Me.MainPageGroup.Name = "RibbonPageGroup1"
        Me.MainPageGroup.Text = "Configuración de Correo"
        '
        'SaveButton
        '
        Me.SaveButton.Caption = "Configuración de Correo"
        Me.SaveButton.Id = 9
        Me.SaveButton.ImageOptions.LargeImageIndex = 0
        Me.SaveButton.Name = "PruebaBarButtonItem"
        ToolTipTitleItem107.Text = "Configuración de Correo"
        ToolTipItem14.LeftIndent = 6
        ToolTipItem14.Text = ""
        ToolTipTitleItem108.LeftIndent = 6
        ToolTipTitleItem108.Text = ""
        SuperToolTip13.Items.Add(ToolTipTitleItem107)
        SuperToolTip13.Items.Add(ToolTipItem14)
        SuperToolTip13.Items.Add(ToolTipTitleItem108)
        Me.SaveButton.SuperTip = SuperToolTip13
        '
        'MainLayout
        '
        Me.MainLayout.Controls.Add(Me.SendTestButton)
        Me.MainLayout.Controls.Add(Me.LoginTextBox)
        Me.MainLayout.Controls.Add(Me.SslCheckBox)
        Me.MainLayout.Controls.Add(Me.PortTextBox)
        Me.MainLayout.Controls.Add(Me.PasswordTextBox)
        Me.MainLayout.Controls.Add(Me.ServerTextBox)
        Me.MainLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainLayout.Location = New System.Drawing.Point(0, 0)
        Me.MainLayout.Name = "LayoutControl1"
        Me.MainLayout.OptionsView.UseDefaultDragAndDropRendering = False
        Me.MainLayout.Root = Me.RootGroup
        Me.MainLayout.Size = New System.Drawing.Size(455, 116)
        Me.MainLayout.TabIndex = 0
        Me.MainLayout.Text = "LayoutControl1"
        '
        'SendTestButton
        '
        Me.SendTestButton.Location = New System.Drawing.Point(329, 80)
        Me.SendTestButton.Name = "PruebaSimpleButton"
        Me.SendTestButton.Size = New System.Drawing.Size(114, 22)
        Me.SendTestButton.StyleController = Me.MainLayout
        ToolTipTitleItem109.Text = "Probar Configuración"
        ToolTipItem15.LeftIndent = 6
        ToolTipItem15.Text = ""
        ToolTipTitleItem110.LeftIndent = 6
        ToolTipTitleItem110.Text = ""
        SuperToolTip14.Items.Add(ToolTipTitleItem109)
        SuperToolTip14.Items.Add(ToolTipItem15)
        SuperToolTip14.Items.Add(ToolTipTitleItem110)
        Me.SendTestButton.SuperTip = SuperToolTip14
        Me.SendTestButton.TabIndex = 10
        Me.SendTestButton.Text = "Probar Configuración"
        '
        'LoginTextBox
        '
        Me.LoginTextBox.Location = New System.Drawing.Point(87, 36)
        Me.LoginTextBox.MenuManager = Me.RibbonControl
        Me.LoginTextBox.Name = "SmtpLoginTextEdit"
        Me.LoginTextBox.Size = New System.Drawing.Size(138, 20)
        Me.LoginTextBox.StyleController = Me.MainLayout
        ToolTipTitleItem111.Text = "Usuario"
        ToolTipItem16.LeftIndent = 6
        ToolTipItem16.Text = ""
        ToolTipTitleItem112.LeftIndent = 6
        ToolTipTitleItem112.Text = ""
        SuperToolTip15.Items.Add(ToolTipTitleItem111)
        SuperToolTip15.Items.Add(ToolTipItem16)
        SuperToolTip15.Items.Add(ToolTipTitleItem112)
        Me.LoginTextBox.SuperTip = SuperToolTip15
        Me.LoginTextBox.TabIndex = 9
        '
        'SslCheckBox
        '
        Me.SslCheckBox.Location = New System.Drawing.Point(85, 60)
        Me.SslCheckBox.MenuManager = Me.RibbonControl
        Me.SslCheckBox.Name = "SSLCheckEdit"
        Me.SslCheckBox.Properties.Caption = ""
        Me.SslCheckBox.Size = New System.Drawing.Size(140, 19)
        Me.SslCheckBox.StyleController = Me.MainLayout
        ToolTipTitleItem113.Text = ""
        ToolTipItem17.LeftIndent = 6
        ToolTipItem17.Text = ""
        ToolTipTitleItem114.LeftIndent = 6
        ToolTipTitleItem114.Text = ""
        SuperToolTip16.Items.Add(ToolTipTitleItem113)
        SuperToolTip16.Items.Add(ToolTipItem17)
        SuperToolTip16.Items.Add(ToolTipTitleItem114)
        Me.SslCheckBox.SuperTip = SuperToolTip16
        Me.SslCheckBox.TabIndex = 8
        '
        'PortTextBox
        '
        Me.PortTextBox.Location = New System.Drawing.Point(304, 12)
        Me.PortTextBox.MenuManager = Me.RibbonControl
        Me.PortTextBox.Name = "SmtpPortTextEdit"
        Me.PortTextBox.Properties.Mask.EditMask = "n0"
        Me.PortTextBox.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.PortTextBox.Size = New System.Drawing.Size(139, 20)
        Me.PortTextBox.StyleController = Me.MainLayout
        ToolTipTitleItem115.Text = "Puerto"
        ToolTipItem18.LeftIndent = 6
        ToolTipItem18.Text = ""
        ToolTipTitleItem116.LeftIndent = 6
        ToolTipTitleItem116.Text = ""
        SuperToolTip17.Items.Add(ToolTipTitleItem115)
        SuperToolTip17.Items.Add(ToolTipItem18)
        SuperToolTip17.Items.Add(ToolTipTitleItem116)
        Me.PortTextBox.SuperTip = SuperToolTip17
        Me.PortTextBox.TabIndex = 6
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(304, 36)
        Me.PasswordTextBox.MenuManager = Me.RibbonControl
        Me.PasswordTextBox.Name = "SmtpPasswordTextEdit"
        Me.PasswordTextBox.Properties.UseSystemPasswordChar = True
        Me.PasswordTextBox.Size = New System.Drawing.Size(139, 20)
        Me.PasswordTextBox.StyleController = Me.MainLayout
        ToolTipTitleItem117.Text = "Contraseña"
        ToolTipItem19.LeftIndent = 6
        ToolTipItem19.Text = ""
        ToolTipTitleItem118.LeftIndent = 6
        ToolTipTitleItem118.Text = ""
        SuperToolTip18.Items.Add(ToolTipTitleItem117)
        SuperToolTip18.Items.Add(ToolTipItem19)
        SuperToolTip18.Items.Add(ToolTipTitleItem118)
        Me.PasswordTextBox.SuperTip = SuperToolTip18
        Me.PasswordTextBox.TabIndex = 5
        '
        'ServerTextBox
        '
        Me.ServerTextBox.Location = New System.Drawing.Point(87, 12)
        Me.ServerTextBox.MenuManager = Me.RibbonControl
        Me.ServerTextBox.Name = "SmtpServerTextEdit"
        Me.ServerTextBox.Size = New System.Drawing.Size(138, 20)
        Me.ServerTextBox.StyleController = Me.MainLayout
        ToolTipTitleItem119.Text = "Servidor de Correo"
        ToolTipItem20.LeftIndent = 6
        ToolTipItem20.Text = ""
        ToolTipTitleItem120.LeftIndent = 6
        ToolTipTitleItem120.Text = ""
        SuperToolTip19.Items.Add(ToolTipTitleItem119)
        SuperToolTip19.Items.Add(ToolTipItem20)
        SuperToolTip19.Items.Add(ToolTipTitleItem120)
        Me.ServerTextBox.SuperTip = SuperToolTip19
        Me.ServerTextBox.TabIndex = 4
        '
        'RootGroup
        '
        Me.RootGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.RootGroup.GroupBordersVisible = False
        Me.RootGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ServerItem, Me.PasswordItem, Me.PortItem, Me.LoginItem, Me.SslItem, Me.SendButtonItem})
        Me.RootGroup.Name = "Root"
        Me.RootGroup.Size = New System.Drawing.Size(455, 116)
        Me.RootGroup.TextVisible = False
        '
        'ServerItem
        '
        Me.ServerItem.AppearanceItemCaption.Options.UseTextOptions = True
        Me.ServerItem.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.ServerItem.Control = Me.ServerTextBox
        Me.ServerItem.Location = New System.Drawing.Point(0, 0)
        Me.ServerItem.Name = "LayoutControlItem1"
        Me.ServerItem.Size = New System.Drawing.Size(217, 24)
        Me.ServerItem.Text = "Servidor de Correo"
        Me.ServerItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.ServerItem.TextSize = New System.Drawing.Size(70, 13)
        Me.ServerItem.TextToControlDistance = 5
        '
        'PasswordItem
        '
        Me.PasswordItem.AppearanceItemCaption.Options.UseTextOptions = True
        Me.PasswordItem.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.PasswordItem.Control = Me.PasswordTextBox
        Me.PasswordItem.Location = New System.Drawing.Point(217, 24)
        Me.PasswordItem.Name = "LayoutControlItem3"
        Me.PasswordItem.Size = New System.Drawing.Size(218, 24)
        Me.PasswordItem.Text = "Contraseña"
        Me.PasswordItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.PasswordItem.TextSize = New System.Drawing.Size(70, 13)
        Me.PasswordItem.TextToControlDistance = 5
        '
        'PortItem
        '
        Me.PortItem.AppearanceItemCaption.Options.UseTextOptions = True
        Me.PortItem.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.PortItem.Control = Me.PortTextBox
        Me.PortItem.Location = New System.Drawing.Point(217, 0)
        Me.PortItem.Name = "LayoutControlItem2"
        Me.PortItem.Size = New System.Drawing.Size(218, 24)
        Me.PortItem.Text = "Puerto"
        Me.PortItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.PortItem.TextSize = New System.Drawing.Size(70, 13)
        Me.PortItem.TextToControlDistance = 5
        '
        'LoginItem
        '
        Me.LoginItem.Control = Me.SslCheckBox
        Me.LoginItem.Location = New System.Drawing.Point(0, 48)
        Me.LoginItem.Name = "LayoutControlItem4"
        Me.LoginItem.Size = New System.Drawing.Size(217, 48)
        Me.LoginItem.Spacing = New DevExpress.XtraLayout.Utils.Padding(73, 0, 0, 0)
        Me.LoginItem.TextSize = New System.Drawing.Size(0, 0)
        Me.LoginItem.TextVisible = False
        '
        'SslItem
        '
        Me.SslItem.AppearanceItemCaption.Options.UseTextOptions = True
        Me.SslItem.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.SslItem.Control = Me.LoginTextBox
        Me.SslItem.Location = New System.Drawing.Point(0, 24)
        Me.SslItem.Name = "LayoutControlItem5"
        Me.SslItem.Size = New System.Drawing.Size(217, 24)
        Me.SslItem.Text = "Usuario"
        Me.SslItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.SslItem.TextSize = New System.Drawing.Size(70, 13)
        Me.SslItem.TextToControlDistance = 5
        '
        'SendButtonItem
        '
        Me.SendButtonItem.Control = Me.SendTestButton
        Me.SendButtonItem.Location = New System.Drawing.Point(217, 48)
        Me.SendButtonItem.Name = "LayoutControlItem6"
        Me.SendButtonItem.Size = New System.Drawing.Size(218, 48)
        Me.SendButtonItem.Spacing = New DevExpress.XtraLayout.Utils.Padding(100, 0, 20, 0)
        Me.SendButtonItem.TextSize = New System.Drawing.Size(0, 0)
        Me.SendButtonItem.TextVisible = False
        '
        'SmallImages
        '
        Me.SmallImages.ImageSize = New System.Drawing.Size(32, 32)
        Me.SmallImages.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImages.Images.SetKeyName(0, "Notice.bmp")
        '
        'EmailSettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(455, 277)
        Me.Name = "ConfiguracionCorreoForm"
        Me.Text = "Configuración de Envío de Correos Outlook"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainLayout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainLayout.ResumeLayout(False)
        CType(Me.LoginTextBox.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SslCheckBox.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PortTextBox.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PasswordTextBox.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ServerTextBox.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RootGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ServerItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PasswordItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PortItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LoginItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SslItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SendButtonItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImages, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SaveButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents MainPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents MainPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents SmallImages As DevExpress.Utils.ImageCollection
    Friend WithEvents MainLayout As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents SendTestButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LoginTextBox As DevExpress.XtraEditors.TextEdit
    Friend WithEvents SslCheckBox As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents PortTextBox As DevExpress.XtraEditors.TextEdit
    Friend WithEvents PasswordTextBox As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ServerTextBox As DevExpress.XtraEditors.TextEdit
    Friend WithEvents RootGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ServerItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents PasswordItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents PortItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LoginItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SslItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SendButtonItem As DevExpress.XtraLayout.LayoutControlItem
End Class
