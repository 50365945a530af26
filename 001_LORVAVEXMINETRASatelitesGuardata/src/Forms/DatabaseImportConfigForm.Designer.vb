Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabaseImportConfigForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DatabaseImportConfigForm))
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SaveBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.BindingFieldsGridControl = New DevExpress.XtraGrid.GridControl()
        Me.BindingFieldsGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.FieldNameGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.BindingFieldNameGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.BindingFieldsRepositoryItemComboBox = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.TableNameComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.DataBaseNameComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.PasswordTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.UserNameTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ServerTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.BindingFieldsGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingFieldsGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingFieldsRepositoryItemComboBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TableNameComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataBaseNameComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PasswordTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ServerTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SaveBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(390, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(390, 438)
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
        Me.RibbonPage1.Text = "Opciones"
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
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.BindingFieldsGridControl)
        Me.LayoutControl1.Controls.Add(Me.TableNameComboBoxEdit)
        Me.LayoutControl1.Controls.Add(Me.DataBaseNameComboBoxEdit)
        Me.LayoutControl1.Controls.Add(Me.PasswordTextEdit)
        Me.LayoutControl1.Controls.Add(Me.UserNameTextEdit)
        Me.LayoutControl1.Controls.Add(Me.ServerTextEdit)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(390, 438)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'BindingFieldsGridControl
        '
        Me.BindingFieldsGridControl.Location = New System.Drawing.Point(12, 132)
        Me.BindingFieldsGridControl.MainView = Me.BindingFieldsGridView
        Me.BindingFieldsGridControl.MenuManager = Me.RibbonControl
        Me.BindingFieldsGridControl.Name = "BindingFieldsGridControl"
        Me.BindingFieldsGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.BindingFieldsRepositoryItemComboBox})
        Me.BindingFieldsGridControl.Size = New System.Drawing.Size(366, 294)
        Me.BindingFieldsGridControl.TabIndex = 9
        Me.BindingFieldsGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.BindingFieldsGridView})
        '
        'BindingFieldsGridView
        '
        Me.BindingFieldsGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.FieldNameGridColumn, Me.BindingFieldNameGridColumn})
        Me.BindingFieldsGridView.GridControl = Me.BindingFieldsGridControl
        Me.BindingFieldsGridView.Name = "BindingFieldsGridView"
        Me.BindingFieldsGridView.OptionsView.ShowGroupPanel = False
        Me.BindingFieldsGridView.OptionsView.ShowViewCaption = True
        Me.BindingFieldsGridView.ViewCaption = "Vinculación de campos"
        '
        'FieldNameGridColumn
        '
        Me.FieldNameGridColumn.Caption = "Campo Layout"
        Me.FieldNameGridColumn.FieldName = "FieldName"
        Me.FieldNameGridColumn.Name = "FieldNameGridColumn"
        Me.FieldNameGridColumn.OptionsColumn.AllowEdit = False
        Me.FieldNameGridColumn.Visible = True
        Me.FieldNameGridColumn.VisibleIndex = 0
        '
        'BindingFieldNameGridColumn
        '
        Me.BindingFieldNameGridColumn.Caption = "Campo Vínculo"
        Me.BindingFieldNameGridColumn.ColumnEdit = Me.BindingFieldsRepositoryItemComboBox
        Me.BindingFieldNameGridColumn.FieldName = "BindingFieldName"
        Me.BindingFieldNameGridColumn.Name = "BindingFieldNameGridColumn"
        Me.BindingFieldNameGridColumn.Visible = True
        Me.BindingFieldNameGridColumn.VisibleIndex = 1
        '
        'BindingFieldsRepositoryItemComboBox
        '
        Me.BindingFieldsRepositoryItemComboBox.AutoHeight = False
        Me.BindingFieldsRepositoryItemComboBox.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.BindingFieldsRepositoryItemComboBox.Name = "BindingFieldsRepositoryItemComboBox"
        '
        'TableNameComboBoxEdit
        '
        Me.TableNameComboBoxEdit.Location = New System.Drawing.Point(84, 108)
        Me.TableNameComboBoxEdit.MenuManager = Me.RibbonControl
        Me.TableNameComboBoxEdit.Name = "TableNameComboBoxEdit"
        Me.TableNameComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.TableNameComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.TableNameComboBoxEdit.Size = New System.Drawing.Size(294, 20)
        Me.TableNameComboBoxEdit.StyleController = Me.LayoutControl1
        Me.TableNameComboBoxEdit.TabIndex = 8
        '
        'DataBaseNameComboBoxEdit
        '
        Me.DataBaseNameComboBoxEdit.Location = New System.Drawing.Point(84, 84)
        Me.DataBaseNameComboBoxEdit.MenuManager = Me.RibbonControl
        Me.DataBaseNameComboBoxEdit.Name = "DataBaseNameComboBoxEdit"
        Me.DataBaseNameComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DataBaseNameComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.DataBaseNameComboBoxEdit.Size = New System.Drawing.Size(294, 20)
        Me.DataBaseNameComboBoxEdit.StyleController = Me.LayoutControl1
        Me.DataBaseNameComboBoxEdit.TabIndex = 7
        '
        'PasswordTextEdit
        '
        Me.PasswordTextEdit.Location = New System.Drawing.Point(84, 60)
        Me.PasswordTextEdit.MenuManager = Me.RibbonControl
        Me.PasswordTextEdit.Name = "PasswordTextEdit"
        Me.PasswordTextEdit.Properties.UseSystemPasswordChar = True
        Me.PasswordTextEdit.Size = New System.Drawing.Size(294, 20)
        Me.PasswordTextEdit.StyleController = Me.LayoutControl1
        Me.PasswordTextEdit.TabIndex = 6
        '
        'UserNameTextEdit
        '
        Me.UserNameTextEdit.Location = New System.Drawing.Point(84, 36)
        Me.UserNameTextEdit.MenuManager = Me.RibbonControl
        Me.UserNameTextEdit.Name = "UserNameTextEdit"
        Me.UserNameTextEdit.Size = New System.Drawing.Size(294, 20)
        Me.UserNameTextEdit.StyleController = Me.LayoutControl1
        Me.UserNameTextEdit.TabIndex = 5
        '
        'ServerTextEdit
        '
        Me.ServerTextEdit.Location = New System.Drawing.Point(84, 12)
        Me.ServerTextEdit.MenuManager = Me.RibbonControl
        Me.ServerTextEdit.Name = "ServerTextEdit"
        Me.ServerTextEdit.Size = New System.Drawing.Size(294, 20)
        Me.ServerTextEdit.StyleController = Me.LayoutControl1
        Me.ServerTextEdit.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2, Me.LayoutControlItem3, Me.LayoutControlItem4, Me.LayoutControlItem5, Me.LayoutControlItem6})
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(390, 438)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.ServerTextEdit
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(370, 24)
        Me.LayoutControlItem1.Text = "Servidor"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(69, 13)
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.UserNameTextEdit
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(370, 24)
        Me.LayoutControlItem2.Text = "Usuario"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(69, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.PasswordTextEdit
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(370, 24)
        Me.LayoutControlItem3.Text = "Contraseña"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(69, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.DataBaseNameComboBoxEdit
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 72)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(370, 24)
        Me.LayoutControlItem4.Text = "Base de Datos"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(69, 13)
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.TableNameComboBoxEdit
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 96)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(370, 24)
        Me.LayoutControlItem5.Text = "Tabla"
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(69, 13)
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.BindingFieldsGridControl
        Me.LayoutControlItem6.Location = New System.Drawing.Point(0, 120)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(370, 298)
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextVisible = False
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "Ribbon_Save_32x32.png")
        '
        'DatabaseImportConfigForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(390, 599)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DatabaseImportConfigForm"
        Me.Text = "CONFIGURACIÓN DE IMPORTACIÓN BD A BD"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.BindingFieldsGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingFieldsGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingFieldsRepositoryItemComboBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TableNameComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataBaseNameComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PasswordTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ServerTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents SaveBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents TableNameComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents DataBaseNameComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents PasswordTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents UserNameTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ServerTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents BindingFieldsGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents BindingFieldsGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents FieldNameGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents BindingFieldNameGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents BindingFieldsRepositoryItemComboBox As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
End Class
End Namespace
