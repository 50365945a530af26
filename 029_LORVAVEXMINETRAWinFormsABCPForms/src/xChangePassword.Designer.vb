<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xChangePassword
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xChangePassword))
        Me.PassImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.ActualPassTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ViewPassCheckButton = New DevExpress.XtraEditors.CheckButton()
        Me.SecurityPanel = New System.Windows.Forms.Panel()
        Me.CancelarSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.AceptarSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.NewPass1TextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.NewPass2TextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.Root = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.UserSimpleLabelItem = New DevExpress.XtraLayout.SimpleLabelItem()
        Me.PassLevelLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.SimpleSeparator1 = New DevExpress.XtraLayout.SimpleSeparator()
        Me.EmptySpaceItem4 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.SimpleLabelItem1 = New DevExpress.XtraLayout.SimpleLabelItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.PassImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.ActualPassTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NewPass1TextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NewPass2TextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Root, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserSimpleLabelItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PassLevelLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleSeparator1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleLabelItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PassImageCollection
        '
        Me.PassImageCollection.ImageStream = CType(resources.GetObject("PassImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.PassImageCollection.Images.SetKeyName(0, "hide_16x16.png")
        Me.PassImageCollection.Images.SetKeyName(1, "show_16x16.png")
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.ActualPassTextEdit)
        Me.LayoutControl1.Controls.Add(Me.ViewPassCheckButton)
        Me.LayoutControl1.Controls.Add(Me.SecurityPanel)
        Me.LayoutControl1.Controls.Add(Me.CancelarSimpleButton)
        Me.LayoutControl1.Controls.Add(Me.AceptarSimpleButton)
        Me.LayoutControl1.Controls.Add(Me.NewPass1TextEdit)
        Me.LayoutControl1.Controls.Add(Me.NewPass2TextEdit)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.Root = Me.Root
        Me.LayoutControl1.Size = New System.Drawing.Size(464, 191)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'ActualPassTextEdit
        '
        Me.ActualPassTextEdit.Location = New System.Drawing.Point(187, 42)
        Me.ActualPassTextEdit.MaximumSize = New System.Drawing.Size(0, 22)
        Me.ActualPassTextEdit.Name = "ActualPassTextEdit"
        Me.ActualPassTextEdit.Properties.UseSystemPasswordChar = True
        Me.ActualPassTextEdit.Size = New System.Drawing.Size(236, 20)
        Me.ActualPassTextEdit.StyleController = Me.LayoutControl1
        Me.ActualPassTextEdit.TabIndex = 6
        '
        'ViewPassCheckButton
        '
        Me.ViewPassCheckButton.ImageOptions.ImageIndex = 1
        Me.ViewPassCheckButton.ImageOptions.ImageList = Me.PassImageCollection
        Me.ViewPassCheckButton.Location = New System.Drawing.Point(427, 65)
        Me.ViewPassCheckButton.Name = "ViewPassCheckButton"
        Me.ViewPassCheckButton.Size = New System.Drawing.Size(25, 22)
        Me.ViewPassCheckButton.StyleController = Me.LayoutControl1
        Me.ViewPassCheckButton.TabIndex = 4
        Me.ViewPassCheckButton.TabStop = False
        '
        'SecurityPanel
        '
        Me.SecurityPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SecurityPanel.Location = New System.Drawing.Point(376, 114)
        Me.SecurityPanel.Name = "SecurityPanel"
        Me.SecurityPanel.Size = New System.Drawing.Size(21, 20)
        Me.SecurityPanel.TabIndex = 5
        '
        'CancelarSimpleButton
        '
        Me.CancelarSimpleButton.ImageOptions.Image = CType(resources.GetObject("CancelarSimpleButton.ImageOptions.Image"), System.Drawing.Image)
        Me.CancelarSimpleButton.Location = New System.Drawing.Point(336, 157)
        Me.CancelarSimpleButton.Name = "CancelarSimpleButton"
        Me.CancelarSimpleButton.Size = New System.Drawing.Size(116, 22)
        Me.CancelarSimpleButton.StyleController = Me.LayoutControl1
        Me.CancelarSimpleButton.TabIndex = 3
        Me.CancelarSimpleButton.Text = "Cancelar"
        '
        'AceptarSimpleButton
        '
        Me.AceptarSimpleButton.ImageOptions.Image = CType(resources.GetObject("AceptarSimpleButton.ImageOptions.Image"), System.Drawing.Image)
        Me.AceptarSimpleButton.Location = New System.Drawing.Point(216, 157)
        Me.AceptarSimpleButton.Name = "AceptarSimpleButton"
        Me.AceptarSimpleButton.Size = New System.Drawing.Size(116, 22)
        Me.AceptarSimpleButton.StyleController = Me.LayoutControl1
        Me.AceptarSimpleButton.TabIndex = 2
        Me.AceptarSimpleButton.Text = "Aceptar"
        '
        'NewPass1TextEdit
        '
        Me.NewPass1TextEdit.Location = New System.Drawing.Point(187, 66)
        Me.NewPass1TextEdit.MaximumSize = New System.Drawing.Size(0, 22)
        Me.NewPass1TextEdit.Name = "NewPass1TextEdit"
        Me.NewPass1TextEdit.Properties.UseSystemPasswordChar = True
        Me.NewPass1TextEdit.Size = New System.Drawing.Size(236, 20)
        Me.NewPass1TextEdit.StyleController = Me.LayoutControl1
        Me.NewPass1TextEdit.TabIndex = 0
        '
        'NewPass2TextEdit
        '
        Me.NewPass2TextEdit.Location = New System.Drawing.Point(187, 90)
        Me.NewPass2TextEdit.MaximumSize = New System.Drawing.Size(0, 22)
        Me.NewPass2TextEdit.Name = "NewPass2TextEdit"
        Me.NewPass2TextEdit.Properties.UseSystemPasswordChar = True
        Me.NewPass2TextEdit.Size = New System.Drawing.Size(236, 20)
        Me.NewPass2TextEdit.StyleController = Me.LayoutControl1
        Me.NewPass2TextEdit.TabIndex = 1
        '
        'Root
        '
        Me.Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.Root.GroupBordersVisible = False
        Me.Root.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem2, Me.LayoutControlItem4, Me.LayoutControlItem1, Me.EmptySpaceItem2, Me.LayoutControlItem5, Me.UserSimpleLabelItem, Me.PassLevelLayoutControlItem, Me.EmptySpaceItem1, Me.EmptySpaceItem3, Me.SimpleSeparator1, Me.EmptySpaceItem4, Me.SimpleLabelItem1, Me.LayoutControlItem6, Me.LayoutControlItem3})
        Me.Root.Name = "Root"
        Me.Root.Size = New System.Drawing.Size(464, 191)
        Me.Root.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.CancelarSimpleButton
        Me.LayoutControlItem2.Location = New System.Drawing.Point(324, 145)
        Me.LayoutControlItem2.MaxSize = New System.Drawing.Size(120, 26)
        Me.LayoutControlItem2.MinSize = New System.Drawing.Size(120, 26)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(120, 26)
        Me.LayoutControlItem2.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextVisible = False
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItem4.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem4.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem4.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem4.AppearanceItemCaption.Options.UseTextOptions = True
        Me.LayoutControlItem4.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LayoutControlItem4.Control = Me.NewPass1TextEdit
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 54)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(415, 24)
        Me.LayoutControlItem4.Text = "Nueva contraseña:"
        Me.LayoutControlItem4.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(170, 13)
        Me.LayoutControlItem4.TextToControlDistance = 5
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.AceptarSimpleButton
        Me.LayoutControlItem1.Location = New System.Drawing.Point(204, 145)
        Me.LayoutControlItem1.MaxSize = New System.Drawing.Size(120, 26)
        Me.LayoutControlItem1.MinSize = New System.Drawing.Size(120, 26)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(120, 26)
        Me.LayoutControlItem1.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextVisible = False
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(0, 145)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(204, 26)
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItem5.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem5.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem5.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem5.AppearanceItemCaption.Options.UseTextOptions = True
        Me.LayoutControlItem5.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LayoutControlItem5.Control = Me.NewPass2TextEdit
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 78)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(415, 24)
        Me.LayoutControlItem5.Text = "Confirmar nueva contraseña:"
        Me.LayoutControlItem5.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(170, 13)
        Me.LayoutControlItem5.TextToControlDistance = 5
        '
        'UserSimpleLabelItem
        '
        Me.UserSimpleLabelItem.AllowHotTrack = False
        Me.UserSimpleLabelItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.UserSimpleLabelItem.AppearanceItemCaption.Options.UseFont = True
        Me.UserSimpleLabelItem.AppearanceItemCaption.Options.UseTextOptions = True
        Me.UserSimpleLabelItem.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.UserSimpleLabelItem.Location = New System.Drawing.Point(0, 0)
        Me.UserSimpleLabelItem.Name = "UserSimpleLabelItem"
        Me.UserSimpleLabelItem.Size = New System.Drawing.Size(444, 17)
        Me.UserSimpleLabelItem.Text = "Cambiando contraseña del usuario: "
        Me.UserSimpleLabelItem.TextSize = New System.Drawing.Size(201, 13)
        '
        'PassLevelLayoutControlItem
        '
        Me.PassLevelLayoutControlItem.Control = Me.SecurityPanel
        Me.PassLevelLayoutControlItem.Location = New System.Drawing.Point(364, 102)
        Me.PassLevelLayoutControlItem.MaxSize = New System.Drawing.Size(80, 0)
        Me.PassLevelLayoutControlItem.MinSize = New System.Drawing.Size(80, 24)
        Me.PassLevelLayoutControlItem.Name = "PassLevelLayoutControlItem"
        Me.PassLevelLayoutControlItem.Size = New System.Drawing.Size(80, 24)
        Me.PassLevelLayoutControlItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.PassLevelLayoutControlItem.Text = "Ninguno"
        Me.PassLevelLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.PassLevelLayoutControlItem.TextLocation = DevExpress.Utils.Locations.Left
        Me.PassLevelLayoutControlItem.TextSize = New System.Drawing.Size(50, 20)
        Me.PassLevelLayoutControlItem.TextToControlDistance = 5
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(0, 126)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(444, 19)
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem3
        '
        Me.EmptySpaceItem3.AllowHotTrack = False
        Me.EmptySpaceItem3.Location = New System.Drawing.Point(0, 102)
        Me.EmptySpaceItem3.Name = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Size = New System.Drawing.Size(148, 24)
        Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
        '
        'SimpleSeparator1
        '
        Me.SimpleSeparator1.AllowHotTrack = False
        Me.SimpleSeparator1.Location = New System.Drawing.Point(0, 28)
        Me.SimpleSeparator1.Name = "SimpleSeparator1"
        Me.SimpleSeparator1.Size = New System.Drawing.Size(444, 2)
        '
        'EmptySpaceItem4
        '
        Me.EmptySpaceItem4.AllowHotTrack = False
        Me.EmptySpaceItem4.Location = New System.Drawing.Point(0, 17)
        Me.EmptySpaceItem4.Name = "EmptySpaceItem4"
        Me.EmptySpaceItem4.Size = New System.Drawing.Size(444, 11)
        Me.EmptySpaceItem4.TextSize = New System.Drawing.Size(0, 0)
        '
        'SimpleLabelItem1
        '
        Me.SimpleLabelItem1.AllowHotTrack = False
        Me.SimpleLabelItem1.Location = New System.Drawing.Point(148, 102)
        Me.SimpleLabelItem1.Name = "SimpleLabelItem1"
        Me.SimpleLabelItem1.Size = New System.Drawing.Size(216, 24)
        Me.SimpleLabelItem1.Text = "Nivel de seguridad:"
        Me.SimpleLabelItem1.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.SimpleLabelItem1.TextSize = New System.Drawing.Size(50, 20)
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.ContentVertAlignment = DevExpress.Utils.VertAlignment.Center
        Me.LayoutControlItem6.Control = Me.ViewPassCheckButton
        Me.LayoutControlItem6.Location = New System.Drawing.Point(415, 30)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(29, 72)
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextVisible = False
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.AppearanceItemCaption.FontStyleDelta = System.Drawing.FontStyle.Bold
        Me.LayoutControlItem3.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem3.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem3.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem3.AppearanceItemCaption.Options.UseTextOptions = True
        Me.LayoutControlItem3.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LayoutControlItem3.Control = Me.ActualPassTextEdit
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 30)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(415, 24)
        Me.LayoutControlItem3.Text = "Contraseña Actual"
        Me.LayoutControlItem3.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(170, 13)
        Me.LayoutControlItem3.TextToControlDistance = 5
        '
        'xChangePassword
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(464, 191)
        Me.Controls.Add(Me.LayoutControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "xChangePassword"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cambiar contraseña"
        CType(Me.PassImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.ActualPassTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NewPass1TextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NewPass2TextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Root, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserSimpleLabelItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PassLevelLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleSeparator1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleLabelItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents CancelarSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents AceptarSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Root As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SecurityPanel As System.Windows.Forms.Panel
    Friend WithEvents PassLevelLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents UserSimpleLabelItem As DevExpress.XtraLayout.SimpleLabelItem
    Friend WithEvents EmptySpaceItem3 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents SimpleSeparator1 As DevExpress.XtraLayout.SimpleSeparator
    Friend WithEvents EmptySpaceItem4 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents SimpleLabelItem1 As DevExpress.XtraLayout.SimpleLabelItem
    Friend WithEvents PassImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents ViewPassCheckButton As DevExpress.XtraEditors.CheckButton
    Friend WithEvents NewPass1TextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents NewPass2TextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ActualPassTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
End Class
