<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ColumnPickerForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ColumnPickerForm))
        Me.MainPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.MainPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.OkButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ColumnListBox = New DevExpress.XtraEditors.ListBoxControl()
        Me.InputGroup = New DevExpress.XtraEditors.GroupControl()
        Me.HintLabel = New System.Windows.Forms.Label()
        Me.NameTextBox = New DevExpress.XtraEditors.TextEdit()
        Me.ListGroup = New DevExpress.XtraEditors.GroupControl()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnListBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InputGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.InputGroup.SuspendLayout()
        CType(Me.NameTextBox.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ListGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ListGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        '
        'RibbonControl.ExpandCollapseItem
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.OkButtonItem})
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.MainPage})
        Me.RibbonControl.Size = New System.Drawing.Size(340, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.ListGroup)
        Me.ClientPanel.Controls.Add(Me.InputGroup)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(340, 317)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "actions-funnel-icon.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "actions-filter-icon.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "actions-fit-column-width-icon.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "actions-find-icon.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "16-cut.bmp")
        '
        'MainPage
        '
        Me.MainPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.MainPageGroup})
        Me.MainPage.Name = "MainPage"
        Me.MainPage.Text = "PARAMETERS"
        '
        'MainPageGroup
        '
        Me.MainPageGroup.ItemLinks.Add(Me.OkButtonItem)
        Me.MainPageGroup.Name = "MainPageGroup"
        Me.MainPageGroup.Text = "ACTIONS"
        '
        'OkButtonItem
        '
        Me.OkButtonItem.Caption = "SAVE"
        Me.OkButtonItem.Id = 9
        Me.OkButtonItem.LargeGlyph = CType(resources.GetObject("OkButtonItem.LargeGlyph"), System.Drawing.Image)
        Me.OkButtonItem.Name = "OkButtonItem"
        Me.OkButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'ColumnListBox
        '
        Me.ColumnListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ColumnListBox.Location = New System.Drawing.Point(2, 21)
        Me.ColumnListBox.Name = "ColumnListBox"
        Me.ColumnListBox.Size = New System.Drawing.Size(336, 194)
        Me.ColumnListBox.TabIndex = 0
        '
        'InputGroup
        '
        Me.InputGroup.Controls.Add(Me.HintLabel)
        Me.InputGroup.Controls.Add(Me.NameTextBox)
        Me.InputGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.InputGroup.Location = New System.Drawing.Point(0, 217)
        Me.InputGroup.Name = "InputGroup"
        Me.InputGroup.Size = New System.Drawing.Size(340, 100)
        Me.InputGroup.TabIndex = 1
        Me.InputGroup.Text = "Parametros"
        '
        'HintLabel
        '
        Me.HintLabel.AutoSize = True
        Me.HintLabel.Location = New System.Drawing.Point(5, 57)
        Me.HintLabel.Name = "HintLabel"
        Me.HintLabel.Size = New System.Drawing.Size(320, 26)
        Me.HintLabel.TabIndex = 1
        Me.HintLabel.Text = "Label"
        '
        'NameTextBox
        '
        Me.NameTextBox.AllowDrop = True
        Me.NameTextBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.NameTextBox.Location = New System.Drawing.Point(2, 21)
        Me.NameTextBox.MenuManager = Me.RibbonControl
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(336, 20)
        Me.NameTextBox.TabIndex = 0
        '
        'ListGroup
        '
        Me.ListGroup.Controls.Add(Me.ColumnListBox)
        Me.ListGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListGroup.Location = New System.Drawing.Point(0, 0)
        Me.ListGroup.Name = "ListGroup"
        Me.ListGroup.Size = New System.Drawing.Size(340, 217)
        Me.ListGroup.TabIndex = 2
        Me.ListGroup.Text = "Instrucciones"
        '
        'ColumnPickerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(340, 479)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "ColumnPickerForm"
        Me.Text = "SAVE FILE"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnListBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InputGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.InputGroup.ResumeLayout(False)
        Me.InputGroup.PerformLayout()
        CType(Me.NameTextBox.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ListGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ListGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OkButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents MainPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents MainPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ListGroup As DevExpress.XtraEditors.GroupControl
    Friend WithEvents ColumnListBox As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents InputGroup As DevExpress.XtraEditors.GroupControl
    Friend WithEvents NameTextBox As DevExpress.XtraEditors.TextEdit
    Friend WithEvents HintLabel As System.Windows.Forms.Label
End Class
