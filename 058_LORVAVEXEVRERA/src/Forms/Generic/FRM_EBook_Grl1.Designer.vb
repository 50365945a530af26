Namespace Forms.Generic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_EBook_Grl1
    Inherits System.Windows.Forms.Form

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

    Public WithEvents pnlPantalla As System.Windows.Forms.Panel
    Public WithEvents StaBar As System.Windows.Forms.StatusBar
    Public WithEvents btnCancelar As System.Windows.Forms.Button
    Public WithEvents lblTitulo As System.Windows.Forms.Label
    Public WithEvents grpAreaTrabajo As System.Windows.Forms.GroupBox
    Public WithEvents grpBotones As System.Windows.Forms.GroupBox
    Public WithEvents StbpnlEstatus As System.Windows.Forms.StatusBarPanel
    Public WithEvents StbpnlMensaje As System.Windows.Forms.StatusBarPanel
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_EBook_Grl1))
        Me.StaBar = New System.Windows.Forms.StatusBar()
        Me.StbpnlEstatus = New System.Windows.Forms.StatusBarPanel()
        Me.StbpnlMensaje = New System.Windows.Forms.StatusBarPanel()
        Me.pnlPantalla = New System.Windows.Forms.Panel()
        Me.grpAreaTrabajo = New System.Windows.Forms.GroupBox()
        Me.grpBotones = New System.Windows.Forms.GroupBox()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.pnlTitulo = New System.Windows.Forms.Panel()
        Me.lblTitulo = New System.Windows.Forms.Label()
        CType(Me.StbpnlEstatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StbpnlMensaje, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPantalla.SuspendLayout()
        Me.grpBotones.SuspendLayout()
        Me.pnlTitulo.SuspendLayout()
        Me.SuspendLayout()
        '
        'StaBar
        '
        Me.StaBar.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StaBar.Location = New System.Drawing.Point(0, 520)
        Me.StaBar.Name = "StaBar"
        Me.StaBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StbpnlEstatus, Me.StbpnlMensaje})
        Me.StaBar.ShowPanels = True
        Me.StaBar.Size = New System.Drawing.Size(774, 24)
        Me.StaBar.TabIndex = 61
        '
        'StbpnlEstatus
        '
        Me.StbpnlEstatus.MinWidth = 50
        Me.StbpnlEstatus.Name = "StbpnlEstatus"
        Me.StbpnlEstatus.Text = "Listo"
        Me.StbpnlEstatus.Width = 150
        '
        'StbpnlMensaje
        '
        Me.StbpnlMensaje.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StbpnlMensaje.Name = "StbpnlMensaje"
        Me.StbpnlMensaje.Width = 607
        '
        'pnlPantalla
        '
        Me.pnlPantalla.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPantalla.Controls.Add(Me.grpAreaTrabajo)
        Me.pnlPantalla.Controls.Add(Me.grpBotones)
        Me.pnlPantalla.Controls.Add(Me.pnlTitulo)
        Me.pnlPantalla.Location = New System.Drawing.Point(7, 4)
        Me.pnlPantalla.Name = "pnlPantalla"
        Me.pnlPantalla.Size = New System.Drawing.Size(760, 512)
        Me.pnlPantalla.TabIndex = 60
        '
        'grpAreaTrabajo
        '
        Me.grpAreaTrabajo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpAreaTrabajo.Location = New System.Drawing.Point(0, 32)
        Me.grpAreaTrabajo.Name = "grpAreaTrabajo"
        Me.grpAreaTrabajo.Size = New System.Drawing.Size(760, 424)
        Me.grpAreaTrabajo.TabIndex = 1
        Me.grpAreaTrabajo.TabStop = False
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
        Me.btnCancelar.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancelar.Image = CType(resources.GetObject("btnCancelar.Image"), System.Drawing.Image)
        Me.btnCancelar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancelar.Location = New System.Drawing.Point(648, 16)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(104, 32)
        Me.btnCancelar.TabIndex = 0
        Me.btnCancelar.Text = "&Cerrar"
        '
        'pnlTitulo
        '
        Me.pnlTitulo.BackgroundImage = CType(resources.GetObject("pnlTitulo.BackgroundImage"), System.Drawing.Image)
        Me.pnlTitulo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTitulo.Controls.Add(Me.lblTitulo)
        Me.pnlTitulo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTitulo.Location = New System.Drawing.Point(0, 0)
        Me.pnlTitulo.Name = "pnlTitulo"
        Me.pnlTitulo.Size = New System.Drawing.Size(760, 32)
        Me.pnlTitulo.TabIndex = 0
        '
        'lblTitulo
        '
        Me.lblTitulo.BackColor = System.Drawing.Color.Transparent
        Me.lblTitulo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTitulo.Font = New System.Drawing.Font("Arial Black", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.ForeColor = System.Drawing.Color.White
        Me.lblTitulo.Location = New System.Drawing.Point(0, 0)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(758, 30)
        Me.lblTitulo.TabIndex = 0
        Me.lblTitulo.Text = "TITULO"
        Me.lblTitulo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FRM_EBook_Grl1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.Controls.Add(Me.StaBar)
        Me.Controls.Add(Me.pnlPantalla)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FRM_EBook_Grl1"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "part:1 - Procesos Generales"
        CType(Me.StbpnlEstatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StbpnlMensaje, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPantalla.ResumeLayout(False)
        Me.grpBotones.ResumeLayout(False)
        Me.pnlTitulo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlTitulo As System.Windows.Forms.Panel
End Class
End Namespace
