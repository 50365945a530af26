Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xSYSALIX460010
    Inherits WinForms.eBookGeneralRibbonForm

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xSYSALIX460010))
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SaveBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.XtraTabControl1 = New DevExpress.XtraTab.XtraTabControl()
        Me.XtraTabPage1 = New DevExpress.XtraTab.XtraTabPage()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.FieldNameGridControl = New DevExpress.XtraGrid.GridControl()
        Me.FieldNameGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.FieldNameGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColumnExternalGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColumnExternalRepositoryItemComboBox = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.TableNameComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.DataBaseComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.VerifySimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.PasswordTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.UserTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ServerTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.DataBaseLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem12 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.XtraTabPage2 = New DevExpress.XtraTab.XtraTabPage()
        Me.LayoutControl2 = New DevExpress.XtraLayout.LayoutControl()
        Me.ProjectIdTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.CancelSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.OkSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.RFCTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ProjectsGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ProjectsGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.RFCGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IdProjectGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem8 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem10 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem11 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem4 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem9 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabControl1.SuspendLayout()
        Me.XtraTabPage1.SuspendLayout()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.FieldNameGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FieldNameGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnExternalRepositoryItemComboBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TableNameComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataBaseComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PasswordTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ServerTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataBaseLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabPage2.SuspendLayout()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl2.SuspendLayout()
        CType(Me.ProjectIdTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RFCTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectsGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectsGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SaveBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(433, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.XtraTabControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(433, 414)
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
        Me.RibbonPage1.Text = "Conexión DB"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.SaveBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "General"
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
        Me.LargeImageCollection.Images.SetKeyName(0, "Save 2 Configuration.png")
        '
        'XtraTabControl1
        '
        Me.XtraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.XtraTabControl1.Location = New System.Drawing.Point(0, 0)
        Me.XtraTabControl1.Name = "XtraTabControl1"
        Me.XtraTabControl1.SelectedTabPage = Me.XtraTabPage1
        Me.XtraTabControl1.Size = New System.Drawing.Size(433, 414)
        Me.XtraTabControl1.TabIndex = 0
        Me.XtraTabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage1, Me.XtraTabPage2})
        '
        'XtraTabPage1
        '
        Me.XtraTabPage1.Controls.Add(Me.LayoutControl1)
        Me.XtraTabPage1.Name = "XtraTabPage1"
        Me.XtraTabPage1.Size = New System.Drawing.Size(427, 386)
        Me.XtraTabPage1.Text = "Server"
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.FieldNameGridControl)
        Me.LayoutControl1.Controls.Add(Me.TableNameComboBoxEdit)
        Me.LayoutControl1.Controls.Add(Me.DataBaseComboBoxEdit)
        Me.LayoutControl1.Controls.Add(Me.VerifySimpleButton)
        Me.LayoutControl1.Controls.Add(Me.PasswordTextEdit)
        Me.LayoutControl1.Controls.Add(Me.UserTextEdit)
        Me.LayoutControl1.Controls.Add(Me.ServerTextEdit)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(481, 76, 650, 400)
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(427, 386)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'FieldNameGridControl
        '
        Me.FieldNameGridControl.Location = New System.Drawing.Point(12, 166)
        Me.FieldNameGridControl.MainView = Me.FieldNameGridView
        Me.FieldNameGridControl.MenuManager = Me.RibbonControl
        Me.FieldNameGridControl.Name = "FieldNameGridControl"
        Me.FieldNameGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ColumnExternalRepositoryItemComboBox})
        Me.FieldNameGridControl.Size = New System.Drawing.Size(403, 208)
        Me.FieldNameGridControl.TabIndex = 14
        Me.FieldNameGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.FieldNameGridView})
        '
        'FieldNameGridView
        '
        Me.FieldNameGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.FieldNameGridColumn, Me.ColumnExternalGridColumn})
        Me.FieldNameGridView.GridControl = Me.FieldNameGridControl
        Me.FieldNameGridView.Name = "FieldNameGridView"
        '
        'FieldNameGridColumn
        '
        Me.FieldNameGridColumn.Caption = "Columna de Datos"
        Me.FieldNameGridColumn.FieldName = "Columna"
        Me.FieldNameGridColumn.Name = "FieldNameGridColumn"
        Me.FieldNameGridColumn.Visible = True
        Me.FieldNameGridColumn.VisibleIndex = 0
        '
        'ColumnExternalGridColumn
        '
        Me.ColumnExternalGridColumn.Caption = "Columna Tabla Externa"
        Me.ColumnExternalGridColumn.ColumnEdit = Me.ColumnExternalRepositoryItemComboBox
        Me.ColumnExternalGridColumn.FieldName = "ColumnaExterna"
        Me.ColumnExternalGridColumn.Name = "ColumnExternalGridColumn"
        Me.ColumnExternalGridColumn.Visible = True
        Me.ColumnExternalGridColumn.VisibleIndex = 1
        '
        'ColumnExternalRepositoryItemComboBox
        '
        Me.ColumnExternalRepositoryItemComboBox.AutoHeight = False
        Me.ColumnExternalRepositoryItemComboBox.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ColumnExternalRepositoryItemComboBox.Name = "ColumnExternalRepositoryItemComboBox"
        '
        'TableNameComboBoxEdit
        '
        Me.TableNameComboBoxEdit.Location = New System.Drawing.Point(83, 108)
        Me.TableNameComboBoxEdit.MenuManager = Me.RibbonControl
        Me.TableNameComboBoxEdit.Name = "TableNameComboBoxEdit"
        Me.TableNameComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.TableNameComboBoxEdit.Size = New System.Drawing.Size(332, 20)
        Me.TableNameComboBoxEdit.StyleController = Me.LayoutControl1
        Me.TableNameComboBoxEdit.TabIndex = 13
        '
        'DataBaseComboBoxEdit
        '
        Me.DataBaseComboBoxEdit.Location = New System.Drawing.Point(83, 84)
        Me.DataBaseComboBoxEdit.MenuManager = Me.RibbonControl
        Me.DataBaseComboBoxEdit.Name = "DataBaseComboBoxEdit"
        Me.DataBaseComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DataBaseComboBoxEdit.Size = New System.Drawing.Size(332, 20)
        Me.DataBaseComboBoxEdit.StyleController = Me.LayoutControl1
        Me.DataBaseComboBoxEdit.TabIndex = 12
        '
        'VerifySimpleButton
        '
        Me.VerifySimpleButton.ImageOptions.Image = My.Resources.Resources.Symbol_Check
        Me.VerifySimpleButton.Location = New System.Drawing.Point(12, 132)
        Me.VerifySimpleButton.Name = "VerifySimpleButton"
        Me.VerifySimpleButton.Size = New System.Drawing.Size(403, 22)
        Me.VerifySimpleButton.StyleController = Me.LayoutControl1
        Me.VerifySimpleButton.TabIndex = 9
        Me.VerifySimpleButton.Text = "Verificar conexión"
        '
        'PasswordTextEdit
        '
        Me.PasswordTextEdit.Location = New System.Drawing.Point(83, 60)
        Me.PasswordTextEdit.MenuManager = Me.RibbonControl
        Me.PasswordTextEdit.Name = "PasswordTextEdit"
        Me.PasswordTextEdit.Properties.UseSystemPasswordChar = True
        Me.PasswordTextEdit.Size = New System.Drawing.Size(332, 20)
        Me.PasswordTextEdit.StyleController = Me.LayoutControl1
        Me.PasswordTextEdit.TabIndex = 6
        '
        'UserTextEdit
        '
        Me.UserTextEdit.Location = New System.Drawing.Point(83, 36)
        Me.UserTextEdit.MenuManager = Me.RibbonControl
        Me.UserTextEdit.Name = "UserTextEdit"
        Me.UserTextEdit.Size = New System.Drawing.Size(332, 20)
        Me.UserTextEdit.StyleController = Me.LayoutControl1
        Me.UserTextEdit.TabIndex = 5
        '
        'ServerTextEdit
        '
        Me.ServerTextEdit.Location = New System.Drawing.Point(83, 12)
        Me.ServerTextEdit.MenuManager = Me.RibbonControl
        Me.ServerTextEdit.Name = "ServerTextEdit"
        Me.ServerTextEdit.Size = New System.Drawing.Size(332, 20)
        Me.ServerTextEdit.StyleController = Me.LayoutControl1
        Me.ServerTextEdit.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2, Me.LayoutControlItem3, Me.LayoutControlItem6, Me.DataBaseLayoutControlItem, Me.LayoutControlItem12, Me.LayoutControlItem4})
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(427, 386)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem1.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem1.Control = Me.ServerTextEdit
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(407, 24)
        Me.LayoutControlItem1.Text = "Servidor:"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(68, 13)
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem2.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem2.Control = Me.UserTextEdit
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(407, 24)
        Me.LayoutControlItem2.Text = "Usuario:"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(68, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem3.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem3.Control = Me.PasswordTextEdit
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(407, 24)
        Me.LayoutControlItem3.Text = "Contraseña: "
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(68, 13)
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.VerifySimpleButton
        Me.LayoutControlItem6.ImageOptions.Image = My.Resources.Resources.Symbol_Check
        Me.LayoutControlItem6.Location = New System.Drawing.Point(0, 120)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Padding = New DevExpress.XtraLayout.Utils.Padding(2, 2, 2, 10)
        Me.LayoutControlItem6.Size = New System.Drawing.Size(407, 34)
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextVisible = False
        '
        'DataBaseLayoutControlItem
        '
        Me.DataBaseLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.DataBaseLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.DataBaseLayoutControlItem.Control = Me.DataBaseComboBoxEdit
        Me.DataBaseLayoutControlItem.Location = New System.Drawing.Point(0, 72)
        Me.DataBaseLayoutControlItem.Name = "DataBaseLayoutControlItem"
        Me.DataBaseLayoutControlItem.Size = New System.Drawing.Size(407, 24)
        Me.DataBaseLayoutControlItem.Text = "Base de datos"
        Me.DataBaseLayoutControlItem.TextSize = New System.Drawing.Size(68, 13)
        '
        'LayoutControlItem12
        '
        Me.LayoutControlItem12.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem12.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem12.Control = Me.TableNameComboBoxEdit
        Me.LayoutControlItem12.Location = New System.Drawing.Point(0, 96)
        Me.LayoutControlItem12.Name = "LayoutControlItem12"
        Me.LayoutControlItem12.Size = New System.Drawing.Size(407, 24)
        Me.LayoutControlItem12.Text = "Tabla"
        Me.LayoutControlItem12.TextSize = New System.Drawing.Size(68, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.FieldNameGridControl
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 154)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(407, 212)
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem4.TextVisible = False
        '
        'XtraTabPage2
        '
        Me.XtraTabPage2.Controls.Add(Me.LayoutControl2)
        Me.XtraTabPage2.Name = "XtraTabPage2"
        Me.XtraTabPage2.PageVisible = False
        Me.XtraTabPage2.Size = New System.Drawing.Size(772, 393)
        Me.XtraTabPage2.Text = "Multiempresa"
        '
        'LayoutControl2
        '
        Me.LayoutControl2.Controls.Add(Me.ProjectIdTextEdit)
        Me.LayoutControl2.Controls.Add(Me.CancelSimpleButton)
        Me.LayoutControl2.Controls.Add(Me.OkSimpleButton)
        Me.LayoutControl2.Controls.Add(Me.RFCTextEdit)
        Me.LayoutControl2.Controls.Add(Me.ProjectsGridControl)
        Me.LayoutControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl2.Name = "LayoutControl2"
        Me.LayoutControl2.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(481, 76, 650, 400)
        Me.LayoutControl2.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl2.Root = Me.LayoutControlGroup2
        Me.LayoutControl2.Size = New System.Drawing.Size(772, 393)
        Me.LayoutControl2.TabIndex = 0
        Me.LayoutControl2.Text = "LayoutControl2"
        '
        'ProjectIdTextEdit
        '
        Me.ProjectIdTextEdit.Location = New System.Drawing.Point(83, 36)
        Me.ProjectIdTextEdit.MenuManager = Me.RibbonControl
        Me.ProjectIdTextEdit.Name = "ProjectIdTextEdit"
        Me.ProjectIdTextEdit.Size = New System.Drawing.Size(677, 20)
        Me.ProjectIdTextEdit.StyleController = Me.LayoutControl2
        Me.ProjectIdTextEdit.TabIndex = 9
        '
        'CancelSimpleButton
        '
        Me.CancelSimpleButton.ImageOptions.Image = My.Resources.Resources.Symbol_Delete_12x12
        Me.CancelSimpleButton.Location = New System.Drawing.Point(496, 60)
        Me.CancelSimpleButton.Name = "CancelSimpleButton"
        Me.CancelSimpleButton.Size = New System.Drawing.Size(264, 22)
        Me.CancelSimpleButton.StyleController = Me.LayoutControl2
        Me.CancelSimpleButton.TabIndex = 8
        Me.CancelSimpleButton.Text = "Cancelar"
        '
        'OkSimpleButton
        '
        Me.OkSimpleButton.ImageOptions.Image = My.Resources.Resources.Symbol_Check
        Me.OkSimpleButton.Location = New System.Drawing.Point(200, 60)
        Me.OkSimpleButton.Name = "OkSimpleButton"
        Me.OkSimpleButton.Size = New System.Drawing.Size(292, 22)
        Me.OkSimpleButton.StyleController = Me.LayoutControl2
        Me.OkSimpleButton.TabIndex = 7
        Me.OkSimpleButton.Text = "Aceptar"
        '
        'RFCTextEdit
        '
        Me.RFCTextEdit.Location = New System.Drawing.Point(83, 12)
        Me.RFCTextEdit.MenuManager = Me.RibbonControl
        Me.RFCTextEdit.Name = "RFCTextEdit"
        Me.RFCTextEdit.Size = New System.Drawing.Size(677, 20)
        Me.RFCTextEdit.StyleController = Me.LayoutControl2
        Me.RFCTextEdit.TabIndex = 5
        '
        'ProjectsGridControl
        '
        Me.ProjectsGridControl.Location = New System.Drawing.Point(12, 120)
        Me.ProjectsGridControl.MainView = Me.ProjectsGridView
        Me.ProjectsGridControl.MenuManager = Me.RibbonControl
        Me.ProjectsGridControl.Name = "ProjectsGridControl"
        Me.ProjectsGridControl.Size = New System.Drawing.Size(748, 261)
        Me.ProjectsGridControl.TabIndex = 4
        Me.ProjectsGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ProjectsGridView})
        '
        'ProjectsGridView
        '
        Me.ProjectsGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.RFCGridColumn, Me.IdProjectGridColumn})
        Me.ProjectsGridView.GridControl = Me.ProjectsGridControl
        Me.ProjectsGridView.Name = "ProjectsGridView"
        Me.ProjectsGridView.OptionsView.ShowViewCaption = True
        Me.ProjectsGridView.ViewCaption = "Proyectos Configurados"
        '
        'RFCGridColumn
        '
        Me.RFCGridColumn.Caption = "RFC Empresa"
        Me.RFCGridColumn.FieldName = "RFC"
        Me.RFCGridColumn.Name = "RFCGridColumn"
        Me.RFCGridColumn.Visible = True
        Me.RFCGridColumn.VisibleIndex = 0
        '
        'IdProjectGridColumn
        '
        Me.IdProjectGridColumn.Caption = "Id Proyecto"
        Me.IdProjectGridColumn.FieldName = "ProjectId"
        Me.IdProjectGridColumn.Name = "IdProjectGridColumn"
        Me.IdProjectGridColumn.Visible = True
        Me.IdProjectGridColumn.VisibleIndex = 1
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup2.GroupBordersVisible = False
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem7, Me.LayoutControlItem8, Me.LayoutControlItem10, Me.EmptySpaceItem2, Me.LayoutControlItem11, Me.EmptySpaceItem4, Me.LayoutControlItem9})
        Me.LayoutControlGroup2.Name = "Root"
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(772, 393)
        Me.LayoutControlGroup2.TextVisible = False
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.ProjectsGridControl
        Me.LayoutControlItem7.Location = New System.Drawing.Point(0, 108)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(752, 265)
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem7.TextVisible = False
        '
        'LayoutControlItem8
        '
        Me.LayoutControlItem8.Control = Me.RFCTextEdit
        Me.LayoutControlItem8.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem8.Name = "LayoutControlItem8"
        Me.LayoutControlItem8.Size = New System.Drawing.Size(752, 24)
        Me.LayoutControlItem8.Text = "RFC Empresa:"
        Me.LayoutControlItem8.TextSize = New System.Drawing.Size(68, 13)
        '
        'LayoutControlItem10
        '
        Me.LayoutControlItem10.Control = Me.OkSimpleButton
        Me.LayoutControlItem10.Location = New System.Drawing.Point(188, 48)
        Me.LayoutControlItem10.Name = "LayoutControlItem10"
        Me.LayoutControlItem10.Size = New System.Drawing.Size(296, 26)
        Me.LayoutControlItem10.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem10.TextVisible = False
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(0, 48)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(188, 26)
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem11
        '
        Me.LayoutControlItem11.Control = Me.CancelSimpleButton
        Me.LayoutControlItem11.Location = New System.Drawing.Point(484, 48)
        Me.LayoutControlItem11.Name = "LayoutControlItem11"
        Me.LayoutControlItem11.Size = New System.Drawing.Size(268, 26)
        Me.LayoutControlItem11.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem11.TextVisible = False
        '
        'EmptySpaceItem4
        '
        Me.EmptySpaceItem4.AllowHotTrack = False
        Me.EmptySpaceItem4.Location = New System.Drawing.Point(0, 74)
        Me.EmptySpaceItem4.Name = "EmptySpaceItem4"
        Me.EmptySpaceItem4.Size = New System.Drawing.Size(752, 34)
        Me.EmptySpaceItem4.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem9
        '
        Me.LayoutControlItem9.Control = Me.ProjectIdTextEdit
        Me.LayoutControlItem9.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem9.Name = "LayoutControlItem9"
        Me.LayoutControlItem9.Size = New System.Drawing.Size(752, 24)
        Me.LayoutControlItem9.Text = "Id Proyecto:"
        Me.LayoutControlItem9.TextSize = New System.Drawing.Size(68, 13)
        '
        'EmptySpaceItem3
        '
        Me.EmptySpaceItem3.AllowHotTrack = False
        Me.EmptySpaceItem3.Location = New System.Drawing.Point(0, 120)
        Me.EmptySpaceItem3.Name = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Size = New System.Drawing.Size(295, 62)
        Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(0, 146)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(408, 36)
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'xSYSALIX460010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(433, 575)
        Me.DescripcionFormulario = "Este formulario permite configurar la conexión de una BD  y  un Book para obtene" & _
    "r comprobantes XML de una BD. Posteriormente serán importados en Guardata, a tra" & _
    "vés del forumulario xSYSALIX450010."
        Me.FechaCreacionFormulario = New Date(2019, 9, 30, 0, 0, 0, 0)
        Me.FechaModificacionFormulario = New Date(2019, 12, 18, 13, 28, 12, 0)
        Me.KeyPreview = True
        Me.Name = "xSYSALIX460010"
        Me.ProgramadorAutor = "Juan Pérez"
        Me.ProgramadorUltimaModificación = "Ing. Pedro Gómez"
        Me.Text = "Conexión DB"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabControl1.ResumeLayout(False)
        Me.XtraTabPage1.ResumeLayout(False)
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.FieldNameGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FieldNameGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnExternalRepositoryItemComboBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TableNameComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataBaseComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PasswordTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ServerTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataBaseLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabPage2.ResumeLayout(False)
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl2.ResumeLayout(False)
        CType(Me.ProjectIdTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RFCTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectsGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectsGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents SaveBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents XtraTabControl1 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPage1 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage2 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents PasswordTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents UserTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ServerTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControl2 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ProjectsGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ProjectsGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents RFCTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem8 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents OkSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem10 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents RFCGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents IdProjectGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CancelSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItem11 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem4 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem3 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents VerifySimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ProjectIdTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem9 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents TableNameComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents DataBaseComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents DataBaseLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem12 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents FieldNameGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents FieldNameGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents FieldNameGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ColumnExternalGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ColumnExternalRepositoryItemComboBox As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
End Class
End Namespace
