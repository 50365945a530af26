Partial Class MainForm
	Inherits System.Windows.Forms.Form

	'Form reemplaza a Dispose para limpiar la lista de componentes.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Requerido por el Diseñador de Windows Forms
	Private components As System.ComponentModel.IContainer

	'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
	'Se puede modificar utilizando el Diseñador de Windows Forms. 
	'No lo modifique con el editor de código.
	Friend WithEvents CriteriaBox As System.Windows.Forms.GroupBox
	Friend WithEvents ButtonPanel As System.Windows.Forms.GroupBox
	Friend WithEvents StatusBarControl As System.Windows.Forms.StatusBar
	Friend WithEvents StatusMessagePanel As System.Windows.Forms.StatusBarPanel
	Friend WithEvents StatusFillPanel As System.Windows.Forms.StatusBarPanel
	Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
	Friend WithEvents SaveButton As System.Windows.Forms.Button
	Friend WithEvents CodeLabel As System.Windows.Forms.Label
	Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
	Friend WithEvents FileNameLabel As System.Windows.Forms.Label
	Friend WithEvents ShortNameLabel As System.Windows.Forms.Label
	Friend WithEvents HiddenCancelButton As System.Windows.Forms.Button
	Friend WithEvents FileNameBox As System.Windows.Forms.TextBox
	Friend WithEvents ShortNameBox As System.Windows.Forms.TextBox
	Friend WithEvents DescriptionBox As System.Windows.Forms.TextBox
	Friend WithEvents CodeBox As System.Windows.Forms.TextBox
	Friend WithEvents FileDialog As System.Windows.Forms.OpenFileDialog
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MainForm))
		Me.CriteriaBox = New System.Windows.Forms.GroupBox()
		Me.FileNameBox = New System.Windows.Forms.TextBox()
		Me.ShortNameBox = New System.Windows.Forms.TextBox()
		Me.DescriptionBox = New System.Windows.Forms.TextBox()
		Me.CodeBox = New System.Windows.Forms.TextBox()
		Me.ShortNameLabel = New System.Windows.Forms.Label()
		Me.FileNameLabel = New System.Windows.Forms.Label()
		Me.DescriptionLabel = New System.Windows.Forms.Label()
		Me.CodeLabel = New System.Windows.Forms.Label()
		Me.ButtonPanel = New System.Windows.Forms.GroupBox()
		Me.HiddenCancelButton = New System.Windows.Forms.Button()
		Me.CancelButton = New System.Windows.Forms.Button()
		Me.SaveButton = New System.Windows.Forms.Button()
		Me.StatusBarControl = New System.Windows.Forms.StatusBar()
		Me.StatusMessagePanel = New System.Windows.Forms.StatusBarPanel()
		Me.StatusFillPanel = New System.Windows.Forms.StatusBarPanel()
		Me.FileDialog = New System.Windows.Forms.OpenFileDialog()
		Me.CriteriaBox.SuspendLayout()
		Me.ButtonPanel.SuspendLayout()
		CType(Me.StatusMessagePanel, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.StatusFillPanel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'CriteriaBox
		'
		Me.CriteriaBox.Controls.Add(Me.FileNameBox)
		Me.CriteriaBox.Controls.Add(Me.ShortNameBox)
		Me.CriteriaBox.Controls.Add(Me.DescriptionBox)
		Me.CriteriaBox.Controls.Add(Me.CodeBox)
		Me.CriteriaBox.Controls.Add(Me.ShortNameLabel)
		Me.CriteriaBox.Controls.Add(Me.FileNameLabel)
		Me.CriteriaBox.Controls.Add(Me.DescriptionLabel)
		Me.CriteriaBox.Controls.Add(Me.CodeLabel)
		Me.CriteriaBox.Location = New System.Drawing.Point(8, 8)
		Me.CriteriaBox.Name = "GroupBox1"
		Me.CriteriaBox.Size = New System.Drawing.Size(440, 136)
		Me.CriteriaBox.TabIndex = 0
		Me.CriteriaBox.TabStop = False
		'
		'FileNameBox
		'
		Me.FileNameBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
		Me.FileNameBox.Location = New System.Drawing.Point(120, 96)
		Me.FileNameBox.Name = "txtUsuario"
		Me.FileNameBox.Size = New System.Drawing.Size(304, 21)
		Me.FileNameBox.TabIndex = 7
		Me.FileNameBox.Text = ""
		'
		'ShortNameBox
		'
		Me.ShortNameBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
		Me.ShortNameBox.Location = New System.Drawing.Point(120, 72)
		Me.ShortNameBox.Name = "txtNombre"
		Me.ShortNameBox.Size = New System.Drawing.Size(48, 21)
		Me.ShortNameBox.TabIndex = 5
		Me.ShortNameBox.Text = ""
		'
		'DescriptionBox
		'
		Me.DescriptionBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
		Me.DescriptionBox.Location = New System.Drawing.Point(120, 48)
		Me.DescriptionBox.Name = "txtClave"
		Me.DescriptionBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.DescriptionBox.Size = New System.Drawing.Size(304, 21)
		Me.DescriptionBox.TabIndex = 3
		Me.DescriptionBox.Text = ""
		'
		'CodeBox
		'
		Me.CodeBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
		Me.CodeBox.Location = New System.Drawing.Point(120, 24)
		Me.CodeBox.MaxLength = 10
		Me.CodeBox.Name = "txtConfirm"
		Me.CodeBox.Size = New System.Drawing.Size(96, 21)
		Me.CodeBox.TabIndex = 1
		Me.CodeBox.Text = ""
		'
		'ShortNameLabel
		'
		Me.ShortNameLabel.AutoSize = True
		Me.ShortNameLabel.Location = New System.Drawing.Point(24, 72)
		Me.ShortNameLabel.Name = "Label4"
		Me.ShortNameLabel.Size = New System.Drawing.Size(71, 17)
		Me.ShortNameLabel.TabIndex = 4
		Me.ShortNameLabel.Text = "Nombres"
		'
		'FileNameLabel
		'
		Me.FileNameLabel.AutoSize = True
		Me.FileNameLabel.Location = New System.Drawing.Point(24, 96)
		Me.FileNameLabel.Name = "Label3"
		Me.FileNameLabel.Size = New System.Drawing.Size(45, 17)
		Me.FileNameLabel.TabIndex = 6
		Me.FileNameLabel.Text = "Activo"
		'
		'DescriptionLabel
		'
		Me.DescriptionLabel.AutoSize = True
		Me.DescriptionLabel.Location = New System.Drawing.Point(24, 48)
		Me.DescriptionLabel.Name = "Label2"
		Me.DescriptionLabel.Size = New System.Drawing.Size(70, 17)
		Me.DescriptionLabel.TabIndex = 2
		Me.DescriptionLabel.Text = "Contraseña"
		'
		'CodeLabel
		'
		Me.CodeLabel.AutoSize = True
		Me.CodeLabel.Location = New System.Drawing.Point(24, 24)
		Me.CodeLabel.Name = "Label1"
		Me.CodeLabel.Size = New System.Drawing.Size(38, 17)
		Me.CodeLabel.TabIndex = 0
		Me.CodeLabel.Text = "Login"
		'
		'ButtonPanel
		'
		Me.ButtonPanel.Controls.Add(Me.HiddenCancelButton)
		Me.ButtonPanel.Controls.Add(Me.CancelButton)
		Me.ButtonPanel.Controls.Add(Me.SaveButton)
		Me.ButtonPanel.Location = New System.Drawing.Point(176, 144)
		Me.ButtonPanel.Name = "GroupBox2"
		Me.ButtonPanel.Size = New System.Drawing.Size(272, 48)
		Me.ButtonPanel.TabIndex = 1
		Me.ButtonPanel.TabStop = False
		'
		'HiddenCancelButton
		'
		Me.HiddenCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.HiddenCancelButton.Enabled = False
		Me.HiddenCancelButton.Location = New System.Drawing.Point(96, 16)
		Me.HiddenCancelButton.Name = "btnCancelar"
		Me.HiddenCancelButton.Size = New System.Drawing.Size(80, 24)
		Me.HiddenCancelButton.TabIndex = 1
		Me.HiddenCancelButton.Text = "&Cancelar"
		'
		'CancelButton
		'
		Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.CancelButton.Location = New System.Drawing.Point(184, 16)
		Me.CancelButton.Name = "btnAceptar"
		Me.CancelButton.Size = New System.Drawing.Size(80, 24)
		Me.CancelButton.TabIndex = 2
		Me.CancelButton.Text = "&Aceptar"
		'
		'SaveButton
		'
		Me.SaveButton.Location = New System.Drawing.Point(8, 16)
		Me.SaveButton.Name = "btnGuardar"
		Me.SaveButton.Size = New System.Drawing.Size(80, 24)
		Me.SaveButton.TabIndex = 0
		Me.SaveButton.Text = "&Guardar"
		'
		'StatusBarControl
		'
		Me.StatusBarControl.Location = New System.Drawing.Point(0, 198)
		Me.StatusBarControl.Name = "StatusBar1"
		Me.StatusBarControl.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusMessagePanel, Me.StatusFillPanel})
		Me.StatusBarControl.ShowPanels = True
		Me.StatusBarControl.Size = New System.Drawing.Size(456, 24)
		Me.StatusBarControl.SizingGrip = False
		Me.StatusBarControl.TabIndex = 2
		Me.StatusBarControl.Text = "StatusBar1"
		'
		'StatusMessagePanel
		'
		Me.StatusMessagePanel.Alignment = System.Windows.Forms.HorizontalAlignment.Center
		Me.StatusMessagePanel.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
		Me.StatusMessagePanel.Text = "Consulta F4 para Buscar"
		Me.StatusMessagePanel.Width = 136
		'
		'StatusFillPanel
		'
		Me.StatusFillPanel.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
		Me.StatusFillPanel.Width = 320
		'
		'MainForm
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
		Me.ClientSize = New System.Drawing.Size(456, 222)
		Me.Controls.Add(Me.StatusBarControl)
		Me.Controls.Add(Me.ButtonPanel)
		Me.Controls.Add(Me.CriteriaBox)
		Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmUsuarios_det"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Detalles de Usuario"
		Me.CriteriaBox.ResumeLayout(False)
		Me.ButtonPanel.ResumeLayout(False)
		CType(Me.StatusMessagePanel, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.StatusFillPanel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub

End Class
