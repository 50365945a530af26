Namespace Presentation
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConnectionImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConnectionImportForm))
        Me.RibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonButton = New DevExpress.XtraBars.BarButtonItem()
        Me.MainPanel = New DevExpress.XtraEditors.PanelControl()
        Me.MainLayout = New DevExpress.XtraLayout.LayoutControl()
        Me.PackageEdit = New DevExpress.XtraEditors.TextEdit()
        Me.FunctionEdit = New DevExpress.XtraEditors.TextEdit()
        Me.PackageTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.UserEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ServiceNameEdit = New DevExpress.XtraEditors.TextEdit()
        Me.PortEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ServerEdit = New DevExpress.XtraEditors.TextEdit()
        Me.PasswordEdit = New DevExpress.XtraEditors.TextEdit()
        Me.DatabaseEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ProtocolCombo = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.OriginCombo = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.MainGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.ServerItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.PasswordItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.PortItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ServiceNameItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.DatabaseItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ProtocolItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ProcedureItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.OriginItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.PackageItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.FunctionItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ProcedureTextItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TestButton = New DevExpress.XtraEditors.SimpleButton()
        Me.ImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.SecondPanel = New DevExpress.XtraEditors.PanelControl()
        Me.SecondLayout = New DevExpress.XtraLayout.LayoutControl()
        Me.ProjectLookup = New DevExpress.XtraEditors.LookUpEdit()
        Me.LicenseEdit = New DevExpress.XtraEditors.TextEdit()
        Me.MultiCompanyCheck = New DevExpress.XtraEditors.CheckEdit()
        Me.SecondGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.EmptySpaceItem = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.ProjectItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LicenseItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.MultiCompanyItem = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        CType(Me.MainLayout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainLayout.SuspendLayout()
        CType(Me.PackageEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FunctionEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PackageTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ServiceNameEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PortEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ServerEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PasswordEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DatabaseEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProtocolCombo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OriginCombo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ServerItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PasswordItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PortItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ServiceNameItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DatabaseItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProtocolItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProcedureItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OriginItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PackageItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FunctionItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProcedureTextItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecondPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SecondPanel.SuspendLayout()
        CType(Me.SecondLayout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SecondLayout.SuspendLayout()
        CType(Me.ProjectLookup.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LicenseEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MultiCompanyCheck.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecondGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LicenseItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MultiCompanyItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.RibbonButton})
        Me.RibbonControl.LargeImages = Me.ImageCollection
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage})
        Me.RibbonControl.Size = New System.Drawing.Size(693, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.SecondPanel)
        Me.ClientPanel.Controls.Add(Me.TestButton)
        Me.ClientPanel.Controls.Add(Me.MainPanel)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(693, 347)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject(StringLookup.GetString(1663635786)), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, StringLookup.GetString(1663635864))
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, StringLookup.GetString(1663635854))
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, StringLookup.GetString(1663635888))
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, StringLookup.GetString(1663635879))
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, StringLookup.GetString(1663635924))
        '
        'RibbonPage
        '
        Me.RibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup})
        Me.RibbonPage.Name = StringLookup.GetString(1663642652)
        Me.RibbonPage.Text = StringLookup.GetString(1663642019)
        '
        'RibbonPageGroup
        '
        Me.RibbonPageGroup.ItemLinks.Add(Me.RibbonButton)
        Me.RibbonPageGroup.Name = StringLookup.GetString(1663642638)
        Me.RibbonPageGroup.Text = StringLookup.GetString(1663649573)
        '
        'RibbonButton
        '
        Me.RibbonButton.Caption = "Guardar"
        Me.RibbonButton.Id = 9
        Me.RibbonButton.ImageOptions.LargeImageIndex = 0
        Me.RibbonButton.Name = StringLookup.GetString(1663651898)
        Me.RibbonButton.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.MainLayout)
        Me.MainPanel.Location = New System.Drawing.Point(4, 10)
        Me.MainPanel.Name = StringLookup.GetString(1663570746)
        Me.MainPanel.Size = New System.Drawing.Size(350, 285)
        Me.MainPanel.TabIndex = 73
        '
        'MainLayout
        '
        Me.MainLayout.Controls.Add(Me.PackageEdit)
        Me.MainLayout.Controls.Add(Me.FunctionEdit)
        Me.MainLayout.Controls.Add(Me.PackageTextEdit)
        Me.MainLayout.Controls.Add(Me.UserEdit)
        Me.MainLayout.Controls.Add(Me.ServiceNameEdit)
        Me.MainLayout.Controls.Add(Me.PortEdit)
        Me.MainLayout.Controls.Add(Me.ServerEdit)
        Me.MainLayout.Controls.Add(Me.PasswordEdit)
        Me.MainLayout.Controls.Add(Me.DatabaseEdit)
        Me.MainLayout.Controls.Add(Me.ProtocolCombo)
        Me.MainLayout.Controls.Add(Me.OriginCombo)
        Me.MainLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainLayout.Location = New System.Drawing.Point(2, 2)
        Me.MainLayout.Name = StringLookup.GetString(1663635952)
        Me.MainLayout.OptionsView.UseDefaultDragAndDropRendering = False
        Me.MainLayout.Root = Me.MainGroup
        Me.MainLayout.Size = New System.Drawing.Size(346, 281)
        Me.MainLayout.TabIndex = 0
        Me.MainLayout.Text = StringLookup.GetString(1663635952)
        '
        'PackageEdit
        '
        Me.PackageEdit.Location = New System.Drawing.Point(125, 247)
        Me.PackageEdit.MenuManager = Me.RibbonControl
        Me.PackageEdit.Name = StringLookup.GetString(1663570727)
        Me.PackageEdit.Size = New System.Drawing.Size(214, 20)
        Me.PackageEdit.StyleController = Me.MainLayout
        Me.PackageEdit.TabIndex = 12
        '
        'FunctionEdit
        '
        Me.FunctionEdit.Location = New System.Drawing.Point(125, 223)
        Me.FunctionEdit.MenuManager = Me.RibbonControl
        Me.FunctionEdit.Name = StringLookup.GetString(1663570774)
        Me.FunctionEdit.Size = New System.Drawing.Size(214, 20)
        Me.FunctionEdit.StyleController = Me.MainLayout
        Me.FunctionEdit.TabIndex = 11
        '
        'PackageTextEdit
        '
        Me.PackageTextEdit.Location = New System.Drawing.Point(125, 199)
        Me.PackageTextEdit.MenuManager = Me.RibbonControl
        Me.PackageTextEdit.Name = StringLookup.GetString(1663570812)
        Me.PackageTextEdit.Size = New System.Drawing.Size(214, 20)
        Me.PackageTextEdit.StyleController = Me.MainLayout
        Me.PackageTextEdit.TabIndex = 10
        '
        'UserEdit
        '
        Me.UserEdit.Location = New System.Drawing.Point(125, 127)
        Me.UserEdit.MenuManager = Me.RibbonControl
        Me.UserEdit.Name = StringLookup.GetString(1663570786)
        Me.UserEdit.Size = New System.Drawing.Size(214, 20)
        Me.UserEdit.StyleController = Me.MainLayout
        Me.UserEdit.TabIndex = 6
        '
        'ServiceNameEdit
        '
        Me.ServiceNameEdit.Location = New System.Drawing.Point(125, 79)
        Me.ServiceNameEdit.MenuManager = Me.RibbonControl
        Me.ServiceNameEdit.Name = StringLookup.GetString(1663570837)
        Me.ServiceNameEdit.Size = New System.Drawing.Size(214, 20)
        Me.ServiceNameEdit.StyleController = Me.MainLayout
        Me.ServiceNameEdit.TabIndex = 3
        '
        'PortEdit
        '
        Me.PortEdit.Location = New System.Drawing.Point(125, 55)
        Me.PortEdit.Name = StringLookup.GetString(1663570877)
        Me.PortEdit.Size = New System.Drawing.Size(214, 20)
        Me.PortEdit.StyleController = Me.MainLayout
        Me.PortEdit.TabIndex = 2
        '
        'ServerEdit
        '
        Me.ServerEdit.Location = New System.Drawing.Point(125, 7)
        Me.ServerEdit.Name = StringLookup.GetString(1663570861)
        Me.ServerEdit.Size = New System.Drawing.Size(214, 20)
        Me.ServerEdit.StyleController = Me.MainLayout
        Me.ServerEdit.TabIndex = 0
        '
        'PasswordEdit
        '
        Me.PasswordEdit.Location = New System.Drawing.Point(125, 151)
        Me.PasswordEdit.Name = StringLookup.GetString(1663570911)
        Me.PasswordEdit.Properties.UseSystemPasswordChar = True
        Me.PasswordEdit.Size = New System.Drawing.Size(214, 20)
        Me.PasswordEdit.StyleController = Me.MainLayout
        Me.PasswordEdit.TabIndex = 7
        '
        'DatabaseEdit
        '
        Me.DatabaseEdit.Location = New System.Drawing.Point(125, 103)
        Me.DatabaseEdit.MenuManager = Me.RibbonControl
        Me.DatabaseEdit.Name = StringLookup.GetString(1663570881)
        Me.DatabaseEdit.Size = New System.Drawing.Size(214, 20)
        Me.DatabaseEdit.StyleController = Me.MainLayout
        Me.DatabaseEdit.TabIndex = 4
        '
        'ProtocolCombo
        '
        Me.ProtocolCombo.EditValue = StringLookup.GetString(1663570932)
        Me.ProtocolCombo.Location = New System.Drawing.Point(125, 31)
        Me.ProtocolCombo.Name = StringLookup.GetString(1663570926)
        Me.ProtocolCombo.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ProtocolCombo.Properties.Items.AddRange(New Object() {StringLookup.GetString(1663570932), StringLookup.GetString(1663577107), StringLookup.GetString(1663577100), StringLookup.GetString(1663577094)})
        Me.ProtocolCombo.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.ProtocolCombo.Size = New System.Drawing.Size(214, 20)
        Me.ProtocolCombo.StyleController = Me.MainLayout
        Me.ProtocolCombo.TabIndex = 1
        '
        'OriginCombo
        '
        Me.OriginCombo.EditValue = "SQL SERVER"
        Me.OriginCombo.Location = New System.Drawing.Point(125, 175)
        Me.OriginCombo.MenuManager = Me.RibbonControl
        Me.OriginCombo.Name = StringLookup.GetString(1663686107)
        Me.OriginCombo.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.OriginCombo.Properties.Items.AddRange(New Object() {"SQL SERVER", "ORACLE", "POSTGRE"})
        Me.OriginCombo.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.OriginCombo.Size = New System.Drawing.Size(214, 20)
        Me.OriginCombo.StyleController = Me.MainLayout
        Me.OriginCombo.TabIndex = 9
        '
        'MainGroup
        '
        Me.MainGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.MainGroup.GroupBordersVisible = False
        Me.MainGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ServerItem, Me.PasswordItem, Me.PortItem, Me.ServiceNameItem, Me.DatabaseItem, Me.ProtocolItem, Me.ProcedureItem, Me.OriginItem, Me.PackageItem, Me.FunctionItem, Me.ProcedureTextItem})
        Me.MainGroup.Name = StringLookup.GetString(1663641837)
        Me.MainGroup.Padding = New DevExpress.XtraLayout.Utils.Padding(5, 5, 5, 5)
        Me.MainGroup.Size = New System.Drawing.Size(346, 281)
        Me.MainGroup.TextVisible = False
        '
        'ServerItem
        '
        Me.ServerItem.AppearanceItemCaption.Font = New System.Drawing.Font(StringLookup.GetString(1663636279), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ServerItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.ServerItem.AppearanceItemCaption.Options.UseFont = True
        Me.ServerItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.ServerItem.Control = Me.ServerEdit
        Me.ServerItem.Location = New System.Drawing.Point(0, 0)
        Me.ServerItem.Name = StringLookup.GetString(1663577136)
        Me.ServerItem.Size = New System.Drawing.Size(336, 24)
        Me.ServerItem.Text = StringLookup.GetString(1663577171)
        Me.ServerItem.TextSize = New System.Drawing.Size(115, 13)
        '
        'PasswordItem
        '
        Me.PasswordItem.AppearanceItemCaption.Font = New System.Drawing.Font(StringLookup.GetString(1663636279), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PasswordItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.PasswordItem.AppearanceItemCaption.Options.UseFont = True
        Me.PasswordItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.PasswordItem.Control = Me.PasswordEdit
        Me.PasswordItem.Location = New System.Drawing.Point(0, 144)
        Me.PasswordItem.Name = StringLookup.GetString(1663577155)
        Me.PasswordItem.Size = New System.Drawing.Size(336, 24)
        Me.PasswordItem.Text = StringLookup.GetString(1663577186)
        Me.PasswordItem.TextSize = New System.Drawing.Size(115, 13)
        '
        'PortItem
        '
        Me.PortItem.AppearanceItemCaption.Font = New System.Drawing.Font(StringLookup.GetString(1663636279), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PortItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.PortItem.AppearanceItemCaption.Options.UseFont = True
        Me.PortItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.PortItem.Control = Me.PortEdit
        Me.PortItem.Location = New System.Drawing.Point(0, 48)
        Me.PortItem.Name = StringLookup.GetString(1663577234)
        Me.PortItem.Size = New System.Drawing.Size(336, 24)
        Me.PortItem.Text = StringLookup.GetString(1663577264)
        Me.PortItem.TextSize = New System.Drawing.Size(115, 13)
        '
        'ServiceNameItem
        '
        Me.ServiceNameItem.AppearanceItemCaption.Font = New System.Drawing.Font(StringLookup.GetString(1663636279), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ServiceNameItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.ServiceNameItem.AppearanceItemCaption.Options.UseFont = True
        Me.ServiceNameItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.ServiceNameItem.Control = Me.ServiceNameEdit
        Me.ServiceNameItem.Location = New System.Drawing.Point(0, 72)
        Me.ServiceNameItem.Name = StringLookup.GetString(1663577262)
        Me.ServiceNameItem.Size = New System.Drawing.Size(336, 24)
        Me.ServiceNameItem.Text = StringLookup.GetString(1663577294)
        Me.ServiceNameItem.TextSize = New System.Drawing.Size(115, 13)
        '
        'DatabaseItem
        '
        Me.DatabaseItem.AppearanceItemCaption.Font = New System.Drawing.Font(StringLookup.GetString(1663636279), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DatabaseItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.DatabaseItem.AppearanceItemCaption.Options.UseFont = True
        Me.DatabaseItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.DatabaseItem.Control = Me.DatabaseEdit
        Me.DatabaseItem.Location = New System.Drawing.Point(0, 96)
        Me.DatabaseItem.Name = StringLookup.GetString(1663577323)
        Me.DatabaseItem.Size = New System.Drawing.Size(336, 24)
        Me.DatabaseItem.Text = StringLookup.GetString(1663577359)
        Me.DatabaseItem.TextSize = New System.Drawing.Size(115, 13)
        '
        'ProtocolItem
        '
        Me.ProtocolItem.AppearanceItemCaption.Font = New System.Drawing.Font(StringLookup.GetString(1663636279), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProtocolItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.ProtocolItem.AppearanceItemCaption.Options.UseFont = True
        Me.ProtocolItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.ProtocolItem.Control = Me.ProtocolCombo
        Me.ProtocolItem.Location = New System.Drawing.Point(0, 24)
        Me.ProtocolItem.Name = StringLookup.GetString(1663577394)
        Me.ProtocolItem.Size = New System.Drawing.Size(336, 24)
        Me.ProtocolItem.Text = StringLookup.GetString(1663577429)
        Me.ProtocolItem.TextSize = New System.Drawing.Size(115, 13)
        '
        'ProcedureItem
        '
        Me.ProcedureItem.AppearanceItemCaption.Font = New System.Drawing.Font(StringLookup.GetString(1663636279), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProcedureItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.ProcedureItem.AppearanceItemCaption.Options.UseFont = True
        Me.ProcedureItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.ProcedureItem.Control = Me.UserEdit
        Me.ProcedureItem.Location = New System.Drawing.Point(0, 120)
        Me.ProcedureItem.Name = StringLookup.GetString(1663636353)
        Me.ProcedureItem.Size = New System.Drawing.Size(336, 24)
        Me.ProcedureItem.Text = StringLookup.GetString(1663655447)
        Me.ProcedureItem.TextSize = New System.Drawing.Size(115, 13)
        '
        'OriginItem
        '
        Me.OriginItem.AppearanceItemCaption.Font = New System.Drawing.Font(StringLookup.GetString(1663636279), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OriginItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.OriginItem.AppearanceItemCaption.Options.UseFont = True
        Me.OriginItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.OriginItem.Control = Me.OriginCombo
        Me.OriginItem.Location = New System.Drawing.Point(0, 168)
        Me.OriginItem.Name = StringLookup.GetString(1663636258)
        Me.OriginItem.Size = New System.Drawing.Size(336, 24)
        Me.OriginItem.Text = StringLookup.GetString(1663686167)
        Me.OriginItem.TextSize = New System.Drawing.Size(115, 13)
        '
        'PackageItem
        '
        Me.PackageItem.AppearanceItemCaption.Font = New System.Drawing.Font(StringLookup.GetString(1663636279), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PackageItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.PackageItem.AppearanceItemCaption.Options.UseFont = True
        Me.PackageItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.PackageItem.Control = Me.PackageTextEdit
        Me.PackageItem.Location = New System.Drawing.Point(0, 192)
        Me.PackageItem.Name = StringLookup.GetString(1663636326)
        Me.PackageItem.Size = New System.Drawing.Size(336, 24)
        Me.PackageItem.Text = StringLookup.GetString(1663577412)
        Me.PackageItem.TextSize = New System.Drawing.Size(115, 13)
        '
        'FunctionItem
        '
        Me.FunctionItem.AppearanceItemCaption.Font = New System.Drawing.Font(StringLookup.GetString(1663636279), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FunctionItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.FunctionItem.AppearanceItemCaption.Options.UseFont = True
        Me.FunctionItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.FunctionItem.Control = Me.FunctionEdit
        Me.FunctionItem.Location = New System.Drawing.Point(0, 216)
        Me.FunctionItem.Name = StringLookup.GetString(1663636469)
        Me.FunctionItem.Size = New System.Drawing.Size(336, 24)
        Me.FunctionItem.Text = StringLookup.GetString(1663577461)
        Me.FunctionItem.TextSize = New System.Drawing.Size(115, 13)
        '
        'ProcedureTextItem
        '
        Me.ProcedureTextItem.AppearanceItemCaption.Font = New System.Drawing.Font(StringLookup.GetString(1663636279), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProcedureTextItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.ProcedureTextItem.AppearanceItemCaption.Options.UseFont = True
        Me.ProcedureTextItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.ProcedureTextItem.Control = Me.PackageEdit
        Me.ProcedureTextItem.Location = New System.Drawing.Point(0, 240)
        Me.ProcedureTextItem.Name = StringLookup.GetString(1663641830)
        Me.ProcedureTextItem.Size = New System.Drawing.Size(336, 31)
        Me.ProcedureTextItem.Text = StringLookup.GetString(1663577500)
        Me.ProcedureTextItem.TextSize = New System.Drawing.Size(115, 13)
        '
        'TestButton
        '
        Me.TestButton.Appearance.Font = New System.Drawing.Font(StringLookup.GetString(1663577475), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TestButton.Appearance.Options.UseFont = True
        Me.TestButton.ImageOptions.Image = CType(resources.GetObject(StringLookup.GetString(1663577535)), System.Drawing.Image)
        Me.TestButton.Location = New System.Drawing.Point(220, 301)
        Me.TestButton.Name = StringLookup.GetString(1663577555)
        Me.TestButton.Size = New System.Drawing.Size(136, 40)
        Me.TestButton.TabIndex = 74
        Me.TestButton.Text = StringLookup.GetString(1663577538)
        '
        'ImageCollection
        '
        Me.ImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollection.ImageStream = CType(resources.GetObject(StringLookup.GetString(1663648660)), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection.Images.SetKeyName(0, StringLookup.GetString(1663648681))
        '
        'SecondPanel
        '
        Me.SecondPanel.Controls.Add(Me.SecondLayout)
        Me.SecondPanel.Location = New System.Drawing.Point(369, 11)
        Me.SecondPanel.Name = StringLookup.GetString(1663689665)
        Me.SecondPanel.Size = New System.Drawing.Size(313, 148)
        Me.SecondPanel.TabIndex = 75
        '
        'SecondLayout
        '
        Me.SecondLayout.Controls.Add(Me.ProjectLookup)
        Me.SecondLayout.Controls.Add(Me.LicenseEdit)
        Me.SecondLayout.Controls.Add(Me.MultiCompanyCheck)
        Me.SecondLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SecondLayout.Location = New System.Drawing.Point(2, 2)
        Me.SecondLayout.Name = StringLookup.GetString(1663636089)
        Me.SecondLayout.Root = Me.SecondGroup
        Me.SecondLayout.Size = New System.Drawing.Size(309, 144)
        Me.SecondLayout.TabIndex = 0
        Me.SecondLayout.Text = StringLookup.GetString(1663636089)
        '
        'ProjectLookup
        '
        Me.ProjectLookup.Location = New System.Drawing.Point(12, 59)
        Me.ProjectLookup.MenuManager = Me.RibbonControl
        Me.ProjectLookup.Name = StringLookup.GetString(1663577576)
        Me.ProjectLookup.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ProjectLookup.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("Id", StringLookup.GetString(1663577621), 15, DevExpress.Utils.FormatType.None, "", True, DevExpress.Utils.HorzAlignment.[Default], DevExpress.Data.ColumnSortOrder.None, DevExpress.Utils.DefaultBoolean.[Default]), New DevExpress.XtraEditors.Controls.LookUpColumnInfo("Name", StringLookup.GetString(1663682719), 50, DevExpress.Utils.FormatType.None, "", True, DevExpress.Utils.HorzAlignment.[Default], DevExpress.Data.ColumnSortOrder.None, DevExpress.Utils.DefaultBoolean.[Default])})
        Me.ProjectLookup.Size = New System.Drawing.Size(285, 20)
        Me.ProjectLookup.StyleController = Me.SecondLayout
        Me.ProjectLookup.TabIndex = 76
        '
        'LicenseEdit
        '
        Me.LicenseEdit.Location = New System.Drawing.Point(63, 35)
        Me.LicenseEdit.MenuManager = Me.RibbonControl
        Me.LicenseEdit.Name = StringLookup.GetString(1663577604)
        Me.LicenseEdit.Properties.Mask.EditMask = StringLookup.GetString(1663577645)
        Me.LicenseEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx
        Me.LicenseEdit.Size = New System.Drawing.Size(234, 20)
        Me.LicenseEdit.StyleController = Me.SecondLayout
        Me.LicenseEdit.TabIndex = 5
        '
        'MultiCompanyCheck
        '
        Me.MultiCompanyCheck.Location = New System.Drawing.Point(12, 12)
        Me.MultiCompanyCheck.MenuManager = Me.RibbonControl
        Me.MultiCompanyCheck.Name = StringLookup.GetString(1663577715)
        Me.MultiCompanyCheck.Properties.Appearance.Font = New System.Drawing.Font(StringLookup.GetString(1663636279), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MultiCompanyCheck.Properties.Appearance.Options.UseFont = True
        Me.MultiCompanyCheck.Properties.Caption = StringLookup.GetString(1663577759)
        Me.MultiCompanyCheck.Properties.ReadOnly = True
        Me.MultiCompanyCheck.Size = New System.Drawing.Size(285, 19)
        Me.MultiCompanyCheck.StyleController = Me.SecondLayout
        Me.MultiCompanyCheck.TabIndex = 4
        '
        'SecondGroup
        '
        Me.SecondGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.SecondGroup.GroupBordersVisible = False
        Me.SecondGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.EmptySpaceItem, Me.ProjectItem, Me.LicenseItem, Me.MultiCompanyItem})
        Me.SecondGroup.Name = StringLookup.GetString(1663636237)
        Me.SecondGroup.Size = New System.Drawing.Size(309, 144)
        Me.SecondGroup.TextVisible = False
        '
        'EmptySpaceItem
        '
        Me.EmptySpaceItem.AllowHotTrack = False
        Me.EmptySpaceItem.Location = New System.Drawing.Point(0, 71)
        Me.EmptySpaceItem.Name = StringLookup.GetString(1663641948)
        Me.EmptySpaceItem.Size = New System.Drawing.Size(289, 53)
        Me.EmptySpaceItem.TextSize = New System.Drawing.Size(0, 0)
        '
        'ProjectItem
        '
        Me.ProjectItem.Control = Me.MultiCompanyCheck
        Me.ProjectItem.Location = New System.Drawing.Point(0, 0)
        Me.ProjectItem.Name = StringLookup.GetString(1663641922)
        Me.ProjectItem.Size = New System.Drawing.Size(289, 23)
        Me.ProjectItem.TextSize = New System.Drawing.Size(0, 0)
        Me.ProjectItem.TextVisible = False
        '
        'LicenseItem
        '
        Me.LicenseItem.AppearanceItemCaption.Font = New System.Drawing.Font(StringLookup.GetString(1663636279), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LicenseItem.AppearanceItemCaption.Options.UseFont = True
        Me.LicenseItem.Control = Me.LicenseEdit
        Me.LicenseItem.Location = New System.Drawing.Point(0, 23)
        Me.LicenseItem.Name = StringLookup.GetString(1663641965)
        Me.LicenseItem.Size = New System.Drawing.Size(289, 24)
        Me.LicenseItem.Text = StringLookup.GetString(1663577728)
        Me.LicenseItem.TextSize = New System.Drawing.Size(48, 13)
        '
        'MultiCompanyItem
        '
        Me.MultiCompanyItem.Control = Me.ProjectLookup
        Me.MultiCompanyItem.Location = New System.Drawing.Point(0, 47)
        Me.MultiCompanyItem.Name = StringLookup.GetString(1663646562)
        Me.MultiCompanyItem.Size = New System.Drawing.Size(289, 24)
        Me.MultiCompanyItem.TextSize = New System.Drawing.Size(0, 0)
        Me.MultiCompanyItem.TextVisible = False
        '
        'ConnectionImportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(693, 508)
        Me.DescripcionFormulario = StringLookup.GetString(1663577776)
        Me.FechaCreacionFormulario = New Date(2019, 5, 13, 18, 8, 51, 0)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = StringLookup.GetString(1663577824)
        Me.ProgramadorAutor = StringLookup.GetString(1663655557)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = StringLookup.GetString(1663577875)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainPanel.ResumeLayout(False)
        CType(Me.MainLayout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainLayout.ResumeLayout(False)
        CType(Me.PackageEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FunctionEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PackageTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ServiceNameEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PortEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ServerEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PasswordEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DatabaseEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProtocolCombo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OriginCombo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ServerItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PasswordItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PortItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ServiceNameItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DatabaseItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProtocolItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProcedureItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OriginItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PackageItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FunctionItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProcedureTextItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SecondPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SecondPanel.ResumeLayout(False)
        CType(Me.SecondLayout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SecondLayout.ResumeLayout(False)
        CType(Me.ProjectLookup.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LicenseEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MultiCompanyCheck.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SecondGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LicenseItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MultiCompanyItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents RibbonButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents TestButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents MainPanel As DevExpress.XtraEditors.PanelControl
    Friend WithEvents MainLayout As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents UserEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ServiceNameEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents PortEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ServerEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents PasswordEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents DatabaseEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ProtocolCombo As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents MainGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ServerItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents PasswordItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents PortItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ServiceNameItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents DatabaseItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ProtocolItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ProcedureItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents OriginCombo As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents OriginItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents PackageEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents FunctionEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents PackageTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents PackageItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents FunctionItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ProcedureTextItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SecondPanel As DevExpress.XtraEditors.PanelControl
    Friend WithEvents SecondLayout As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents MultiCompanyCheck As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents SecondGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents EmptySpaceItem As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents ProjectItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ProjectLookup As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents LicenseEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LicenseItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents MultiCompanyItem As DevExpress.XtraLayout.LayoutControlItem
End Class
End Namespace
