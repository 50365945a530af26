Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportSelectionForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportSelectionForm))
        Me.GeneralLayoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.CancelSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.AcceptSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.ReportLookUpEdit = New DevExpress.XtraEditors.LookUpEdit()
        Me.ButtonNameTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.ButtonNameLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ReportLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GeneralLayoutControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GeneralLayoutControl.SuspendLayout()
        CType(Me.ReportLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonNameLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReportLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        '
        '
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Size = New System.Drawing.Size(406, 27)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.GeneralLayoutControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 27)
        Me.ClientPanel.Size = New System.Drawing.Size(406, 125)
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
        'GeneralLayoutControl
        '
        Me.GeneralLayoutControl.Controls.Add(Me.CancelSimpleButton)
        Me.GeneralLayoutControl.Controls.Add(Me.AcceptSimpleButton)
        Me.GeneralLayoutControl.Controls.Add(Me.ReportLookUpEdit)
        Me.GeneralLayoutControl.Controls.Add(Me.ButtonNameTextEdit)
        Me.GeneralLayoutControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GeneralLayoutControl.Location = New System.Drawing.Point(0, 0)
        Me.GeneralLayoutControl.Name = "GeneralLayoutControl"
        Me.GeneralLayoutControl.OptionsView.UseDefaultDragAndDropRendering = False
        Me.GeneralLayoutControl.Root = Me.LayoutControlGroup1
        Me.GeneralLayoutControl.Size = New System.Drawing.Size(406, 125)
        Me.GeneralLayoutControl.TabIndex = 0
        Me.GeneralLayoutControl.Text = "LayoutControl1"
        '
        'CancelSimpleButton
        '
        Me.CancelSimpleButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelSimpleButton.Image = My.Resources.Resources.Symbol_Delete_12x12
        Me.CancelSimpleButton.Location = New System.Drawing.Point(325, 91)
        Me.CancelSimpleButton.Name = "CancelSimpleButton"
        Me.CancelSimpleButton.Size = New System.Drawing.Size(69, 22)
        Me.CancelSimpleButton.StyleController = Me.GeneralLayoutControl
        Me.CancelSimpleButton.TabIndex = 7
        Me.CancelSimpleButton.Text = "Cancelar"
        '
        'AcceptSimpleButton
        '
        Me.AcceptSimpleButton.Image = My.Resources.Resources.Symbol_Check
        Me.AcceptSimpleButton.Location = New System.Drawing.Point(252, 91)
        Me.AcceptSimpleButton.Name = "AcceptSimpleButton"
        Me.AcceptSimpleButton.Size = New System.Drawing.Size(69, 22)
        Me.AcceptSimpleButton.StyleController = Me.GeneralLayoutControl
        Me.AcceptSimpleButton.TabIndex = 6
        Me.AcceptSimpleButton.Text = "Aceptar"
        '
        'ReportLookUpEdit
        '
        Me.ReportLookUpEdit.Location = New System.Drawing.Point(64, 36)
        Me.ReportLookUpEdit.MenuManager = Me.RibbonControl
        Me.ReportLookUpEdit.Name = "ReportLookUpEdit"
        Me.ReportLookUpEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Down)})
        Me.ReportLookUpEdit.Properties.NullText = ""
        Me.ReportLookUpEdit.Size = New System.Drawing.Size(330, 20)
        Me.ReportLookUpEdit.StyleController = Me.GeneralLayoutControl
        Me.ReportLookUpEdit.TabIndex = 5
        '
        'ButtonNameTextEdit
        '
        Me.ButtonNameTextEdit.Location = New System.Drawing.Point(64, 12)
        Me.ButtonNameTextEdit.MenuManager = Me.RibbonControl
        Me.ButtonNameTextEdit.Name = "ButtonNameTextEdit"
        Me.ButtonNameTextEdit.Size = New System.Drawing.Size(330, 20)
        Me.ButtonNameTextEdit.StyleController = Me.GeneralLayoutControl
        Me.ButtonNameTextEdit.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ButtonNameLayoutControlItem, Me.ReportLayoutControlItem, Me.LayoutControlItem1, Me.LayoutControlItem2, Me.EmptySpaceItem2, Me.EmptySpaceItem1})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(406, 125)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'ButtonNameLayoutControlItem
        '
        Me.ButtonNameLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonNameLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.ButtonNameLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.ButtonNameLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.ButtonNameLayoutControlItem.Control = Me.ButtonNameTextEdit
        Me.ButtonNameLayoutControlItem.CustomizationFormText = "Nombre:"
        Me.ButtonNameLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.ButtonNameLayoutControlItem.Name = "ButtonNameLayoutControlItem"
        Me.ButtonNameLayoutControlItem.Size = New System.Drawing.Size(386, 24)
        Me.ButtonNameLayoutControlItem.Text = "Nombre:"
        Me.ButtonNameLayoutControlItem.TextSize = New System.Drawing.Size(49, 13)
        '
        'ReportLayoutControlItem
        '
        Me.ReportLayoutControlItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.ReportLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        Me.ReportLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.ReportLayoutControlItem.Control = Me.ReportLookUpEdit
        Me.ReportLayoutControlItem.CustomizationFormText = "Reporte:"
        Me.ReportLayoutControlItem.Location = New System.Drawing.Point(0, 24)
        Me.ReportLayoutControlItem.Name = "ReportLayoutControlItem"
        Me.ReportLayoutControlItem.Size = New System.Drawing.Size(386, 24)
        Me.ReportLayoutControlItem.Text = "Reporte:"
        Me.ReportLayoutControlItem.TextSize = New System.Drawing.Size(49, 13)
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.AcceptSimpleButton
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(240, 79)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(73, 26)
        Me.LayoutControlItem1.Text = "LayoutControlItem1"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextToControlDistance = 0
        Me.LayoutControlItem1.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.CancelSimpleButton
        Me.LayoutControlItem2.CustomizationFormText = "LayoutControlItem2"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(313, 79)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(73, 26)
        Me.LayoutControlItem2.Text = "LayoutControlItem2"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextToControlDistance = 0
        Me.LayoutControlItem2.TextVisible = False
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(0, 79)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(240, 26)
        Me.EmptySpaceItem2.Text = "EmptySpaceItem2"
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(0, 48)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(386, 31)
        Me.EmptySpaceItem1.Text = "EmptySpaceItem1"
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'ReportSelectionForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.CancelButton = Me.CancelSimpleButton
        Me.ClientSize = New System.Drawing.Size(406, 183)
        Me.Name = "ReportSelectionForm"
        Me.Text = "Seleccion de Reporte"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GeneralLayoutControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GeneralLayoutControl.ResumeLayout(False)
        CType(Me.ReportLookUpEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonNameLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReportLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GeneralLayoutControl As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents CancelSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents AcceptSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ButtonNameLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ReportLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Public WithEvents ReportLookUpEdit As DevExpress.XtraEditors.LookUpEdit
    Public WithEvents ButtonNameTextEdit As DevExpress.XtraEditors.TextEdit
End Class
End Namespace
