Partial Class MenuPermissionForm
	Inherits System.Windows.Forms.Form

	Private components As System.ComponentModel.IContainer
	Friend WithEvents panelMenuBar As System.Windows.Forms.Panel
	Friend WithEvents panelTitleBar As System.Windows.Forms.Panel
	Friend WithEvents panelTop As System.Windows.Forms.Panel
	Friend WithEvents UIStatusBar As System.Windows.Forms.StatusBar
	Friend WithEvents UIStatusBarPanelNULL As System.Windows.Forms.StatusBarPanel
	Friend WithEvents UIStatusBarPanelDate As System.Windows.Forms.StatusBarPanel
	Friend WithEvents lblTitleBar As System.Windows.Forms.Label
	Friend WithEvents gbxBotones As System.Windows.Forms.GroupBox
	Friend WithEvents btnCancelar As System.Windows.Forms.Button
	Friend WithEvents groupBoxSection As System.Windows.Forms.GroupBox
	Friend WithEvents rbtSinCategoria As System.Windows.Forms.RadioButton
	Friend WithEvents rbtConCategoria As System.Windows.Forms.RadioButton
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents pnlMenu_Fotos As System.Windows.Forms.Panel
	Friend WithEvents pnlArbol As System.Windows.Forms.Panel
	Friend WithEvents txtNombreImagen As System.Windows.Forms.TextBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents PicBox1 As System.Windows.Forms.PictureBox
	Friend WithEvents btnAbrirFotoM As System.Windows.Forms.Button
	Friend WithEvents label3 As System.Windows.Forms.Label
	Friend WithEvents txtMenuOpcionName As System.Windows.Forms.TextBox
	Friend WithEvents label2 As System.Windows.Forms.Label
	Friend WithEvents txtMenuOIcoFile_O_Desc As System.Windows.Forms.TextBox
	Friend WithEvents label4 As System.Windows.Forms.Label
	Friend WithEvents btnAceptar As System.Windows.Forms.Button
	Friend WithEvents pnlMenu_Arbol As System.Windows.Forms.Panel
	Friend WithEvents arbolMenu As System.Windows.Forms.TreeView
	Friend WithEvents txtMenuSeleccionado As System.Windows.Forms.TextBox
	Friend WithEvents lblMenuSeleccionado As System.Windows.Forms.Label
	Friend WithEvents txtIdMenuSelected As System.Windows.Forms.TextBox
	Friend WithEvents lblIdMenuSelected As System.Windows.Forms.Label
	Friend WithEvents imlFotos As System.Windows.Forms.ImageList

	''' <summary>
	''' Método Dispose sobrecargado para liberar objetos gestionados por la clase.
	''' </summary>
	''' <param name="disposing">Indica si se liberan los recursos administrados.</param>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If components IsNot Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)

	End Sub 'Dispose 

#Region "IU - Interfaz de Usuario"

	''' <summary>
	''' Inicializar componentes
	''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MenuPermissionForm))
        Me.panelMenuBar = New System.Windows.Forms.Panel()
        Me.panelTitleBar = New System.Windows.Forms.Panel()
        Me.lblTitleBar = New System.Windows.Forms.Label()
        Me.panelTop = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.pnlArbol = New System.Windows.Forms.Panel()
        Me.txtIdMenuSelected = New System.Windows.Forms.TextBox()
        Me.lblIdMenuSelected = New System.Windows.Forms.Label()
        Me.txtMenuSeleccionado = New System.Windows.Forms.TextBox()
        Me.lblMenuSeleccionado = New System.Windows.Forms.Label()
        Me.arbolMenu = New System.Windows.Forms.TreeView()
        Me.imlFotos = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlMenu_Fotos = New System.Windows.Forms.Panel()
        Me.txtNombreImagen = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PicBox1 = New System.Windows.Forms.PictureBox()
        Me.btnAbrirFotoM = New System.Windows.Forms.Button()
        Me.label3 = New System.Windows.Forms.Label()
        Me.pnlMenu_Arbol = New System.Windows.Forms.Panel()
        Me.txtMenuOIcoFile_O_Desc = New System.Windows.Forms.TextBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.txtMenuOpcionName = New System.Windows.Forms.TextBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.groupBoxSection = New System.Windows.Forms.GroupBox()
        Me.rbtConCategoria = New System.Windows.Forms.RadioButton()
        Me.rbtSinCategoria = New System.Windows.Forms.RadioButton()
        Me.gbxBotones = New System.Windows.Forms.GroupBox()
        Me.btnAceptar = New System.Windows.Forms.Button()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.UIStatusBar = New System.Windows.Forms.StatusBar()
        Me.UIStatusBarPanelNULL = New System.Windows.Forms.StatusBarPanel()
        Me.UIStatusBarPanelDate = New System.Windows.Forms.StatusBarPanel()
        Me.panelMenuBar.SuspendLayout()
        Me.panelTitleBar.SuspendLayout()
        Me.panelTop.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlArbol.SuspendLayout()
        Me.pnlMenu_Fotos.SuspendLayout()
        Me.pnlMenu_Arbol.SuspendLayout()
        Me.groupBoxSection.SuspendLayout()
        Me.gbxBotones.SuspendLayout()
        CType(Me.UIStatusBarPanelNULL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UIStatusBarPanelDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panelMenuBar
        '
        Me.panelMenuBar.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.panelMenuBar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelMenuBar.Controls.Add(Me.panelTitleBar)
        Me.panelMenuBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelMenuBar.Location = New System.Drawing.Point(0, 0)
        Me.panelMenuBar.Name = "panelMenuBar"
        Me.panelMenuBar.Size = New System.Drawing.Size(758, 32)
        Me.panelMenuBar.TabIndex = 1
        '
        'panelTitleBar
        '
        Me.panelTitleBar.BackgroundImage = CType(resources.GetObject("panelTitleBar.BackgroundImage"), System.Drawing.Image)
        Me.panelTitleBar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelTitleBar.Controls.Add(Me.lblTitleBar)
        Me.panelTitleBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelTitleBar.Location = New System.Drawing.Point(0, 0)
        Me.panelTitleBar.Name = "panelTitleBar"
        Me.panelTitleBar.Size = New System.Drawing.Size(756, 32)
        Me.panelTitleBar.TabIndex = 9
        '
        'lblTitleBar
        '
        Me.lblTitleBar.BackColor = System.Drawing.Color.Transparent
        Me.lblTitleBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTitleBar.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitleBar.ForeColor = System.Drawing.Color.White
        Me.lblTitleBar.Location = New System.Drawing.Point(0, 0)
        Me.lblTitleBar.Name = "lblTitleBar"
        Me.lblTitleBar.Size = New System.Drawing.Size(754, 30)
        Me.lblTitleBar.TabIndex = 0
        Me.lblTitleBar.Text = "Configuración Personal de Menú"
        Me.lblTitleBar.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'panelTop
        '
        Me.panelTop.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelTop.Controls.Add(Me.GroupBox1)
        Me.panelTop.Controls.Add(Me.groupBoxSection)
        Me.panelTop.Controls.Add(Me.gbxBotones)
        Me.panelTop.Controls.Add(Me.panelMenuBar)
        Me.panelTop.Location = New System.Drawing.Point(8, 8)
        Me.panelTop.Name = "panelTop"
        Me.panelTop.Size = New System.Drawing.Size(758, 516)
        Me.panelTop.TabIndex = 2
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.pnlArbol)
        Me.GroupBox1.Controls.Add(Me.pnlMenu_Fotos)
        Me.GroupBox1.Controls.Add(Me.pnlMenu_Arbol)
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(0, 112)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(758, 352)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Módulo del Menú a Editar"
        '
        'pnlArbol
        '
        Me.pnlArbol.Controls.Add(Me.txtIdMenuSelected)
        Me.pnlArbol.Controls.Add(Me.lblIdMenuSelected)
        Me.pnlArbol.Controls.Add(Me.txtMenuSeleccionado)
        Me.pnlArbol.Controls.Add(Me.lblMenuSeleccionado)
        Me.pnlArbol.Controls.Add(Me.arbolMenu)
        Me.pnlArbol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlArbol.Location = New System.Drawing.Point(3, 88)
        Me.pnlArbol.Name = "pnlArbol"
        Me.pnlArbol.Size = New System.Drawing.Size(752, 261)
        Me.pnlArbol.TabIndex = 1
        '
        'txtIdMenuSelected
        '
        Me.txtIdMenuSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtIdMenuSelected.Location = New System.Drawing.Point(456, 232)
        Me.txtIdMenuSelected.MaxLength = 50
        Me.txtIdMenuSelected.Name = "txtIdMenuSelected"
        Me.txtIdMenuSelected.ReadOnly = True
        Me.txtIdMenuSelected.Size = New System.Drawing.Size(248, 20)
        Me.txtIdMenuSelected.TabIndex = 41
        Me.txtIdMenuSelected.Text = String.Empty
        '
        'lblIdMenuSelected
        '
        Me.lblIdMenuSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblIdMenuSelected.Location = New System.Drawing.Point(368, 232)
        Me.lblIdMenuSelected.Name = "lblIdMenuSelected"
        Me.lblIdMenuSelected.Size = New System.Drawing.Size(48, 23)
        Me.lblIdMenuSelected.TabIndex = 40
        Me.lblIdMenuSelected.Text = "No. ID :"
        '
        'txtMenuSeleccionado
        '
        Me.txtMenuSeleccionado.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtMenuSeleccionado.Location = New System.Drawing.Point(104, 232)
        Me.txtMenuSeleccionado.MaxLength = 50
        Me.txtMenuSeleccionado.Name = "txtMenuSeleccionado"
        Me.txtMenuSeleccionado.ReadOnly = True
        Me.txtMenuSeleccionado.Size = New System.Drawing.Size(240, 20)
        Me.txtMenuSeleccionado.TabIndex = 39
        Me.txtMenuSeleccionado.Text = String.Empty
        '
        'lblMenuSeleccionado
        '
        Me.lblMenuSeleccionado.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblMenuSeleccionado.Location = New System.Drawing.Point(16, 232)
        Me.lblMenuSeleccionado.Name = "lblMenuSeleccionado"
        Me.lblMenuSeleccionado.Size = New System.Drawing.Size(80, 23)
        Me.lblMenuSeleccionado.TabIndex = 38
        Me.lblMenuSeleccionado.Text = "Selección :"
        '
        'arbolMenu
        '
        Me.arbolMenu.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.arbolMenu.ImageList = Me.imlFotos
        Me.arbolMenu.Location = New System.Drawing.Point(8, 8)
        Me.arbolMenu.Name = "arbolMenu"
        Me.arbolMenu.Size = New System.Drawing.Size(736, 208)
        Me.arbolMenu.TabIndex = 0
        '
        'imlFotos
        '
        Me.imlFotos.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlFotos.ImageStream = CType(resources.GetObject("imlFotos.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlFotos.TransparentColor = System.Drawing.Color.Transparent
        '
        'pnlMenu_Fotos
        '
        Me.pnlMenu_Fotos.Controls.Add(Me.txtNombreImagen)
        Me.pnlMenu_Fotos.Controls.Add(Me.Label1)
        Me.pnlMenu_Fotos.Controls.Add(Me.PicBox1)
        Me.pnlMenu_Fotos.Controls.Add(Me.btnAbrirFotoM)
        Me.pnlMenu_Fotos.Controls.Add(Me.label3)
        Me.pnlMenu_Fotos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMenu_Fotos.Location = New System.Drawing.Point(3, 88)
        Me.pnlMenu_Fotos.Name = "pnlMenu_Fotos"
        Me.pnlMenu_Fotos.Size = New System.Drawing.Size(752, 261)
        Me.pnlMenu_Fotos.TabIndex = 0
        '
        'txtNombreImagen
        '
        Me.txtNombreImagen.Location = New System.Drawing.Point(88, 152)
        Me.txtNombreImagen.MaxLength = 199
        Me.txtNombreImagen.Name = "txtNombreImagen"
        Me.txtNombreImagen.Size = New System.Drawing.Size(440, 20)
        Me.txtNombreImagen.TabIndex = 32
        Me.txtNombreImagen.Text = String.Empty
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(552, 112)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = "Imagen Icono"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PicBox1
        '
        Me.PicBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicBox1.Image = CType(resources.GetObject("PicBox1.Image"), System.Drawing.Image)
        Me.PicBox1.Location = New System.Drawing.Point(552, 32)
        Me.PicBox1.Name = "PicBox1"
        Me.PicBox1.Size = New System.Drawing.Size(80, 72)
        Me.PicBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicBox1.TabIndex = 34
        Me.PicBox1.TabStop = False
        '
        'btnAbrirFotoM
        '
        Me.btnAbrirFotoM.Image = CType(resources.GetObject("btnAbrirFotoM.Image"), System.Drawing.Image)
        Me.btnAbrirFotoM.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAbrirFotoM.Location = New System.Drawing.Point(544, 144)
        Me.btnAbrirFotoM.Name = "btnAbrirFotoM"
        Me.btnAbrirFotoM.Size = New System.Drawing.Size(96, 32)
        Me.btnAbrirFotoM.TabIndex = 33
        Me.btnAbrirFotoM.TabStop = False
        Me.btnAbrirFotoM.Text = "Buscar"
        '
        'label3
        '
        Me.label3.Location = New System.Drawing.Point(88, 120)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(144, 23)
        Me.label3.TabIndex = 31
        Me.label3.Text = "Nombre de imágen :"
        '
        'pnlMenu_Arbol
        '
        Me.pnlMenu_Arbol.Controls.Add(Me.txtMenuOIcoFile_O_Desc)
        Me.pnlMenu_Arbol.Controls.Add(Me.label4)
        Me.pnlMenu_Arbol.Controls.Add(Me.txtMenuOpcionName)
        Me.pnlMenu_Arbol.Controls.Add(Me.label2)
        Me.pnlMenu_Arbol.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMenu_Arbol.Location = New System.Drawing.Point(3, 16)
        Me.pnlMenu_Arbol.Name = "pnlMenu_Arbol"
        Me.pnlMenu_Arbol.Size = New System.Drawing.Size(752, 72)
        Me.pnlMenu_Arbol.TabIndex = 1
        '
        'txtMenuOIcoFile_O_Desc
        '
        Me.txtMenuOIcoFile_O_Desc.Location = New System.Drawing.Point(136, 40)
        Me.txtMenuOIcoFile_O_Desc.MaxLength = 199
        Me.txtMenuOIcoFile_O_Desc.Multiline = True
        Me.txtMenuOIcoFile_O_Desc.Name = "txtMenuOIcoFile_O_Desc"
        Me.txtMenuOIcoFile_O_Desc.Size = New System.Drawing.Size(592, 20)
        Me.txtMenuOIcoFile_O_Desc.TabIndex = 39
        Me.txtMenuOIcoFile_O_Desc.Text = String.Empty
        '
        'label4
        '
        Me.label4.Location = New System.Drawing.Point(24, 40)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(112, 23)
        Me.label4.TabIndex = 38
        Me.label4.Text = "Descripción :"
        '
        'txtMenuOpcionName
        '
        Me.txtMenuOpcionName.Location = New System.Drawing.Point(136, 16)
        Me.txtMenuOpcionName.MaxLength = 50
        Me.txtMenuOpcionName.Name = "txtMenuOpcionName"
        Me.txtMenuOpcionName.Size = New System.Drawing.Size(184, 20)
        Me.txtMenuOpcionName.TabIndex = 37
        Me.txtMenuOpcionName.Text = String.Empty
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(24, 16)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(112, 23)
        Me.label2.TabIndex = 36
        Me.label2.Text = "Nombre del Menú :"
        '
        'groupBoxSection
        '
        Me.groupBoxSection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.groupBoxSection.Controls.Add(Me.rbtConCategoria)
        Me.groupBoxSection.Controls.Add(Me.rbtSinCategoria)
        Me.groupBoxSection.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.groupBoxSection.Location = New System.Drawing.Point(0, 48)
        Me.groupBoxSection.Name = "groupBoxSection"
        Me.groupBoxSection.Size = New System.Drawing.Size(758, 56)
        Me.groupBoxSection.TabIndex = 3
        Me.groupBoxSection.TabStop = False
        Me.groupBoxSection.Text = "Elija el tipo de Nuevo Menú a Crear"
        '
        'rbtConCategoria
        '
        Me.rbtConCategoria.Checked = True
        Me.rbtConCategoria.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtConCategoria.Location = New System.Drawing.Point(304, 24)
        Me.rbtConCategoria.Name = "rbtConCategoria"
        Me.rbtConCategoria.Size = New System.Drawing.Size(200, 24)
        Me.rbtConCategoria.TabIndex = 1
        Me.rbtConCategoria.TabStop = True
        Me.rbtConCategoria.Text = "Con Categoría de Menú"
        '
        'rbtSinCategoria
        '
        Me.rbtSinCategoria.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtSinCategoria.Location = New System.Drawing.Point(88, 24)
        Me.rbtSinCategoria.Name = "rbtSinCategoria"
        Me.rbtSinCategoria.Size = New System.Drawing.Size(200, 24)
        Me.rbtSinCategoria.TabIndex = 0
        Me.rbtSinCategoria.Text = "Sin Categoría de Menú"
        '
        'gbxBotones
        '
        Me.gbxBotones.Controls.Add(Me.btnAceptar)
        Me.gbxBotones.Controls.Add(Me.btnCancelar)
        Me.gbxBotones.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.gbxBotones.Location = New System.Drawing.Point(0, 460)
        Me.gbxBotones.Name = ResourceStrings.GetString(589856797)
        Me.gbxBotones.Size = New System.Drawing.Size(758, 56)
        Me.gbxBotones.TabIndex = 2
        Me.gbxBotones.TabStop = False
        '
        'btnAceptar
        '
        Me.btnAceptar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAceptar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAceptar.Image = CType(resources.GetObject(ResourceStrings.GetString(589856812)), System.Drawing.Image)
        Me.btnAceptar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAceptar.Location = New System.Drawing.Point(518, 16)
        Me.btnAceptar.Name = ResourceStrings.GetString(589856821)
        Me.btnAceptar.Size = New System.Drawing.Size(112, 32)
        Me.btnAceptar.TabIndex = 1
        Me.btnAceptar.Text = ResourceStrings.GetString(589856836)
        '
        'btnCancelar
        '
        Me.btnCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancelar.Image = CType(resources.GetObject(ResourceStrings.GetString(589856849)), System.Drawing.Image)
        Me.btnCancelar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancelar.Location = New System.Drawing.Point(638, 16)
        Me.btnCancelar.Name = ResourceStrings.GetString(589856889)
        Me.btnCancelar.Size = New System.Drawing.Size(112, 32)
        Me.btnCancelar.TabIndex = 0
        Me.btnCancelar.Text = ResourceStrings.GetString(589856903)
        '
        'UIStatusBar
        '
        Me.UIStatusBar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UIStatusBar.Location = New System.Drawing.Point(0, 528)
        Me.UIStatusBar.Name = ResourceStrings.GetString(589856913)
        Me.UIStatusBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.UIStatusBarPanelNULL, Me.UIStatusBarPanelDate})
        Me.UIStatusBar.ShowPanels = True
        Me.UIStatusBar.Size = New System.Drawing.Size(774, 16)
        Me.UIStatusBar.TabIndex = 3
        '
        'UIStatusBarPanelNULL
        '
        Me.UIStatusBarPanelNULL.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.UIStatusBarPanelNULL.Text = ResourceStrings.GetString(589856932)
        Me.UIStatusBarPanelNULL.Width = 131
        '
        'UIStatusBarPanelDate
        '
        Me.UIStatusBarPanelDate.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.UIStatusBarPanelDate.Width = 627
        '
        'MenuPermissionForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.Controls.Add(Me.UIStatusBar)
        Me.Controls.Add(Me.panelTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MenuPermissionForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Elección del Menú"
        Me.panelMenuBar.ResumeLayout(False)
        Me.panelTitleBar.ResumeLayout(False)
        Me.panelTop.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.pnlArbol.ResumeLayout(False)
        Me.pnlMenu_Fotos.ResumeLayout(False)
        Me.pnlMenu_Arbol.ResumeLayout(False)
        Me.groupBoxSection.ResumeLayout(False)
        Me.gbxBotones.ResumeLayout(False)
        CType(Me.UIStatusBarPanelNULL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UIStatusBarPanelDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
