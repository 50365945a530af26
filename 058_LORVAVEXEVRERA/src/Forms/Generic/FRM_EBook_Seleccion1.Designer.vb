Namespace Forms.Generic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_EBook_Seleccion1
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso ic IsNot Nothing Then
            ic.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents pnlFondoInferior As System.Windows.Forms.Panel
    Friend WithEvents grpOpcion As System.Windows.Forms.GroupBox
    Friend WithEvents pnlFondoSuperior As System.Windows.Forms.Panel
    Friend WithEvents lblOpcion As System.Windows.Forms.Label
    Public WithEvents lblEstatus As System.Windows.Forms.Label
    Public WithEvents StaBar As System.Windows.Forms.StatusBar
    Public WithEvents btnCancelar As System.Windows.Forms.Button
    Public WithEvents lblTitulo As System.Windows.Forms.Label
    Public WithEvents lsbOpciones As System.Windows.Forms.ListBox
    Public WithEvents txtOpcion As System.Windows.Forms.TextBox
    Public WithEvents grpBotones As System.Windows.Forms.GroupBox
    Friend WithEvents StatusBarPanel3 As System.Windows.Forms.StatusBarPanel

    'Requerido por el Diseñador de Windows Forms
    Private ic As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_EBook_Seleccion1))
        Me.StaBar = New System.Windows.Forms.StatusBar()
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel3 = New System.Windows.Forms.StatusBarPanel()
        Me.pnlFondoInferior = New System.Windows.Forms.Panel()
        Me.grpOpcion = New System.Windows.Forms.GroupBox()
        Me.txtOpcion = New System.Windows.Forms.TextBox()
        Me.lblEstatus = New System.Windows.Forms.Label()
        Me.lsbOpciones = New System.Windows.Forms.ListBox()
        Me.lblOpcion = New System.Windows.Forms.Label()
        Me.grpBotones = New System.Windows.Forms.GroupBox()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.pnlFondoSuperior = New System.Windows.Forms.Panel()
        Me.lblTitulo = New System.Windows.Forms.Label()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFondoInferior.SuspendLayout()
        Me.grpOpcion.SuspendLayout()
        Me.grpBotones.SuspendLayout()
        Me.pnlFondoSuperior.SuspendLayout()
        Me.SuspendLayout()
        '
        'StaBar
        '
        Me.StaBar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StaBar.Location = New System.Drawing.Point(0, 520)
        Me.StaBar.Name = "StaBar"
        Me.StaBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2, Me.StatusBarPanel3})
        Me.StaBar.ShowPanels = True
        Me.StaBar.Size = New System.Drawing.Size(774, 24)
        Me.StaBar.TabIndex = 63
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.MinWidth = 50
        Me.StatusBarPanel1.Name = "StatusBarPanel1"
        Me.StatusBarPanel1.Text = "Panel1"
        Me.StatusBarPanel1.Width = 150
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.StatusBarPanel2.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel2.Name = "StatusBarPanel2"
        Me.StatusBarPanel2.Width = 597
        '
        'StatusBarPanel3
        '
        Me.StatusBarPanel3.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.StatusBarPanel3.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.StatusBarPanel3.Name = "StatusBarPanel3"
        Me.StatusBarPanel3.ToolTipText = "Versión: 1.0.8.49"
        Me.StatusBarPanel3.Width = 10
        '
        'pnlFondoInferior
        '
        Me.pnlFondoInferior.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlFondoInferior.Controls.Add(Me.grpOpcion)
        Me.pnlFondoInferior.Controls.Add(Me.grpBotones)
        Me.pnlFondoInferior.Controls.Add(Me.pnlFondoSuperior)
        Me.pnlFondoInferior.Location = New System.Drawing.Point(7, 8)
        Me.pnlFondoInferior.Name = "pnlFondoInferior"
        Me.pnlFondoInferior.Size = New System.Drawing.Size(760, 512)
        Me.pnlFondoInferior.TabIndex = 62
        '
        'grpOpcion
        '
        Me.grpOpcion.Controls.Add(Me.txtOpcion)
        Me.grpOpcion.Controls.Add(Me.lblEstatus)
        Me.grpOpcion.Controls.Add(Me.lsbOpciones)
        Me.grpOpcion.Controls.Add(Me.lblOpcion)
        Me.grpOpcion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpOpcion.Location = New System.Drawing.Point(0, 32)
        Me.grpOpcion.Name = "grpOpcion"
        Me.grpOpcion.Size = New System.Drawing.Size(760, 424)
        Me.grpOpcion.TabIndex = 1
        Me.grpOpcion.TabStop = False
        '
        'txtOpcion
        '
        Me.txtOpcion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOpcion.Location = New System.Drawing.Point(128, 384)
        Me.txtOpcion.Name = "txtOpcion"
        Me.txtOpcion.ReadOnly = True
        Me.txtOpcion.Size = New System.Drawing.Size(592, 20)
        Me.txtOpcion.TabIndex = 3
        '
        'lblEstatus
        '
        Me.lblEstatus.BackColor = System.Drawing.Color.White
        Me.lblEstatus.Font = New System.Drawing.Font("Arial", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEstatus.ForeColor = System.Drawing.Color.Navy
        Me.lblEstatus.Location = New System.Drawing.Point(80, 176)
        Me.lblEstatus.Name = "lblEstatus"
        Me.lblEstatus.Size = New System.Drawing.Size(576, 24)
        Me.lblEstatus.TabIndex = 2
        Me.lblEstatus.Text = "ESPERANDO DATOS..."
        Me.lblEstatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblEstatus.Visible = False
        '
        'lsbOpciones
        '
        Me.lsbOpciones.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lsbOpciones.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lsbOpciones.ItemHeight = 15
        Me.lsbOpciones.Location = New System.Drawing.Point(40, 32)
        Me.lsbOpciones.Name = "lsbOpciones"
        Me.lsbOpciones.Size = New System.Drawing.Size(680, 319)
        Me.lsbOpciones.TabIndex = 1
        '
        'lblOpcion
        '
        Me.lblOpcion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblOpcion.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOpcion.Location = New System.Drawing.Point(40, 384)
        Me.lblOpcion.Name = "lblOpcion"
        Me.lblOpcion.Size = New System.Drawing.Size(88, 16)
        Me.lblOpcion.TabIndex = 0
        Me.lblOpcion.Text = "Opción:"
        '
        'grpBotones
        '
        Me.grpBotones.Controls.Add(Me.btnCancelar)
        Me.grpBotones.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpBotones.Location = New System.Drawing.Point(0, 456)
        Me.grpBotones.Name = "grpBotones"
        Me.grpBotones.Size = New System.Drawing.Size(760, 56)
        Me.grpBotones.TabIndex = 2
        Me.grpBotones.TabStop = False
        '
        'btnCancelar
        '
        Me.btnCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelar.CausesValidation = False
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancelar.Image = CType(resources.GetObject("btnCancelar.Image"), System.Drawing.Image)
        Me.btnCancelar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancelar.Location = New System.Drawing.Point(648, 16)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(104, 32)
        Me.btnCancelar.TabIndex = 0
        Me.btnCancelar.Text = "C&ancelar"
        '
        'pnlFondoSuperior
        '
        Me.pnlFondoSuperior.BackgroundImage = CType(resources.GetObject("pnlFondoSuperior.BackgroundImage"), System.Drawing.Image)
        Me.pnlFondoSuperior.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFondoSuperior.Controls.Add(Me.lblTitulo)
        Me.pnlFondoSuperior.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFondoSuperior.Location = New System.Drawing.Point(0, 0)
        Me.pnlFondoSuperior.Name = "pnlFondoSuperior"
        Me.pnlFondoSuperior.Size = New System.Drawing.Size(760, 32)
        Me.pnlFondoSuperior.TabIndex = 0
        '
        'lblTitulo
        '
        Me.lblTitulo.BackColor = System.Drawing.Color.Transparent
        Me.lblTitulo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTitulo.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.ForeColor = System.Drawing.Color.White
        Me.lblTitulo.Location = New System.Drawing.Point(0, 0)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(758, 30)
        Me.lblTitulo.TabIndex = 0
        Me.lblTitulo.Text = "TITULO DEL FORMULARIO"
        Me.lblTitulo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FRM_EBook_Seleccion1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.Controls.Add(Me.StaBar)
        Me.Controls.Add(Me.pnlFondoInferior)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FRM_EBook_Seleccion1"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Consultas"
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFondoInferior.ResumeLayout(False)
        Me.grpOpcion.ResumeLayout(False)
        Me.grpOpcion.PerformLayout()
        Me.grpBotones.ResumeLayout(False)
        Me.pnlFondoSuperior.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
