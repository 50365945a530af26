Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Comment
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lblFolio As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Usuario2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txtHisto As System.Windows.Forms.TextBox
    Friend WithEvents Usuario1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtProv As System.Windows.Forms.TextBox
    Friend WithEvents txtUnit As System.Windows.Forms.TextBox
    Friend WithEvents txtDate As System.Windows.Forms.TextBox
    Friend WithEvents txtChargeUser As System.Windows.Forms.TextBox
    Friend WithEvents txtClaimed As System.Windows.Forms.TextBox
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents txtAdd As System.Windows.Forms.TextBox
    Friend WithEvents lblDescPregunta As System.Windows.Forms.Label
    Friend WithEvents lblTipo As System.Windows.Forms.Label
    Friend WithEvents lblDetalle As System.Windows.Forms.Label
    Friend WithEvents lblDescRespuesta As System.Windows.Forms.Label
    Friend WithEvents lblTipoRespuesta As System.Windows.Forms.Label
    Friend WithEvents lblRespuesta As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtProv = New System.Windows.Forms.TextBox()
        Me.txtUnit = New System.Windows.Forms.TextBox()
        Me.txtDate = New System.Windows.Forms.TextBox()
        Me.lblFolio = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Usuario2 = New System.Windows.Forms.GroupBox()
        Me.txtHisto = New System.Windows.Forms.TextBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.txtChargeUser = New System.Windows.Forms.TextBox()
        Me.txtClaimed = New System.Windows.Forms.TextBox()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Usuario1 = New System.Windows.Forms.GroupBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.txtAdd = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblDescPregunta = New System.Windows.Forms.Label()
        Me.lblTipo = New System.Windows.Forms.Label()
        Me.lblDetalle = New System.Windows.Forms.Label()
        Me.lblDescRespuesta = New System.Windows.Forms.Label()
        Me.lblTipoRespuesta = New System.Windows.Forms.Label()
        Me.lblRespuesta = New System.Windows.Forms.Label()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox3.Controls.Add(Me.lblDescPregunta)
        Me.lblDescPregunta.Location = New System.Drawing.Point(12, 24)
        Me.lblDescPregunta.Name = "lblDescPregunta"
        Me.lblDescPregunta.Size = New System.Drawing.Size(92, 20)
        Me.GroupBox3.Controls.Add(Me.lblTipo)
        Me.lblTipo.Location = New System.Drawing.Point(12, 47)
        Me.lblTipo.Name = "lblTipo"
        Me.lblTipo.Size = New System.Drawing.Size(92, 20)
        Me.GroupBox3.Controls.Add(Me.lblDetalle)
        Me.lblDetalle.Location = New System.Drawing.Point(12, 71)
        Me.lblDetalle.Name = "lblDetalle"
        Me.lblDetalle.Size = New System.Drawing.Size(92, 20)
        Me.GroupBox5.Controls.Add(Me.lblDescRespuesta)
        Me.lblDescRespuesta.Location = New System.Drawing.Point(12, 24)
        Me.lblDescRespuesta.Name = "lblDescRespuesta"
        Me.lblDescRespuesta.Size = New System.Drawing.Size(92, 20)
        Me.GroupBox5.Controls.Add(Me.lblTipoRespuesta)
        Me.lblTipoRespuesta.Location = New System.Drawing.Point(12, 47)
        Me.lblTipoRespuesta.Name = "lblTipoRespuesta"
        Me.lblTipoRespuesta.Size = New System.Drawing.Size(92, 20)
        Me.GroupBox5.Controls.Add(Me.lblRespuesta)
        Me.lblRespuesta.Location = New System.Drawing.Point(12, 71)
        Me.lblRespuesta.Name = "lblRespuesta"
        Me.lblRespuesta.Size = New System.Drawing.Size(92, 20)
        Me.Usuario2.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.Usuario1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtProv)
        Me.GroupBox3.Controls.Add(Me.txtUnit)
        Me.GroupBox3.Controls.Add(Me.txtDate)
        Me.GroupBox3.Controls.Add(Me.lblFolio)
        Me.GroupBox3.Controls.Add(Me.lblTitle)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Font = New System.Drawing.Font("", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox3.Location = New System.Drawing.Point(1, 2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(614, 120)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = ""
        '
        'txtProv
        '
        Me.txtProv.Location = New System.Drawing.Point(117, 70)
        Me.txtProv.MaxLength = 1000
        Me.txtProv.Multiline = True
        Me.txtProv.Name = "txtProv"
        Me.txtProv.ReadOnly = True
        Me.txtProv.Size = New System.Drawing.Size(484, 45)
        Me.txtProv.TabIndex = 7
        Me.txtProv.TabStop = False
        Me.txtProv.Text = ""
        '
        'txtUnit
        '
        Me.txtUnit.Location = New System.Drawing.Point(117, 46)
        Me.txtUnit.Name = "txtUnit"
        Me.txtUnit.ReadOnly = True
        Me.txtUnit.Size = New System.Drawing.Size(484, 21)
        Me.txtUnit.TabIndex = 6
        Me.txtUnit.TabStop = False
        Me.txtUnit.Text = ""
        '
        'txtDate
        '
        Me.txtDate.Location = New System.Drawing.Point(117, 22)
        Me.txtDate.Name = "txtDate"
        Me.txtDate.ReadOnly = True
        Me.txtDate.Size = New System.Drawing.Size(484, 21)
        Me.txtDate.TabIndex = 0
        Me.txtDate.TabStop = False
        Me.txtDate.Text = ""
        '
        'lblFolio
        '
        Me.lblFolio.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblFolio.Location = New System.Drawing.Point(12, 71)
        Me.lblFolio.Name = "lblFolio"
        Me.lblFolio.Size = New System.Drawing.Size(92, 20)
        Me.lblFolio.TabIndex = 3
        Me.lblFolio.Text = ""
        '
        'lblTitle
        '
        Me.lblTitle.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblTitle.Location = New System.Drawing.Point(12, 47)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(92, 20)
        Me.lblTitle.TabIndex = 2
        Me.lblTitle.Text = ""
        '
        'Label4
        '
        Me.Label4.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.Label4.Location = New System.Drawing.Point(12, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(92, 20)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = ""
        '
        'Usuario2
        '
        Me.Usuario2.Controls.Add(Me.txtHisto)
        Me.Usuario2.Font = New System.Drawing.Font("", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Usuario2.ForeColor = System.Drawing.Color.Black
        Me.Usuario2.Location = New System.Drawing.Point(2, 245)
        Me.Usuario2.Name = "Usuario2"
        Me.Usuario2.Size = New System.Drawing.Size(614, 191)
        Me.Usuario2.TabIndex = 5
        Me.Usuario2.TabStop = False
        Me.Usuario2.Text = ""
        '
        'txtHisto
        '
        Me.txtHisto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtHisto.Font = New System.Drawing.Font("", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHisto.Location = New System.Drawing.Point(3, 17)
        Me.txtHisto.Multiline = True
        Me.txtHisto.Name = "txtHisto"
        Me.txtHisto.ReadOnly = True
        Me.txtHisto.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtHisto.Size = New System.Drawing.Size(608, 171)
        Me.txtHisto.TabIndex = 0
        Me.txtHisto.TabStop = False
        Me.txtHisto.Text = ""
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.txtChargeUser)
        Me.GroupBox5.Controls.Add(Me.txtClaimed)
        Me.GroupBox5.Controls.Add(Me.txtTitle)
        Me.GroupBox5.Controls.Add(Me.Label20)
        Me.GroupBox5.Controls.Add(Me.Label21)
        Me.GroupBox5.Controls.Add(Me.Label22)
        Me.GroupBox5.Font = New System.Drawing.Font("", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox5.Location = New System.Drawing.Point(2, 123)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(614, 120)
        Me.GroupBox5.TabIndex = 6
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = ""
        '
        'txtChargeUser
        '
        Me.txtChargeUser.Location = New System.Drawing.Point(117, 70)
        Me.txtChargeUser.MaxLength = 1000
        Me.txtChargeUser.Multiline = True
        Me.txtChargeUser.Name = "txtChargeUser"
        Me.txtChargeUser.ReadOnly = True
        Me.txtChargeUser.Size = New System.Drawing.Size(484, 45)
        Me.txtChargeUser.TabIndex = 7
        Me.txtChargeUser.TabStop = False
        Me.txtChargeUser.Text = ""
        '
        'txtClaimed
        '
        Me.txtClaimed.Location = New System.Drawing.Point(117, 46)
        Me.txtClaimed.Name = "txtClaimed"
        Me.txtClaimed.ReadOnly = True
        Me.txtClaimed.Size = New System.Drawing.Size(484, 21)
        Me.txtClaimed.TabIndex = 6
        Me.txtClaimed.TabStop = False
        Me.txtClaimed.Text = ""
        '
        'txtTitle
        '
        Me.txtTitle.Location = New System.Drawing.Point(117, 22)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.ReadOnly = True
        Me.txtTitle.Size = New System.Drawing.Size(484, 21)
        Me.txtTitle.TabIndex = 0
        Me.txtTitle.TabStop = False
        Me.txtTitle.Text = ""
        '
        'Label20
        '
        Me.Label20.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.Label20.Location = New System.Drawing.Point(12, 71)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(92, 20)
        Me.Label20.TabIndex = 3
        Me.Label20.Text = ""
        '
        'Label21
        '
        Me.Label21.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.Label21.Location = New System.Drawing.Point(12, 47)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(92, 20)
        Me.Label21.TabIndex = 2
        Me.Label21.Text = ""
        '
        'Label22
        '
        Me.Label22.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.Label22.Location = New System.Drawing.Point(12, 24)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(92, 20)
        Me.Label22.TabIndex = 0
        Me.Label22.Text = ""
        '
        'Usuario1
        '
        Me.Usuario1.Controls.Add(Me.btnSave)
        Me.Usuario1.Controls.Add(Me.txtAdd)
        Me.Usuario1.Font = New System.Drawing.Font("", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Usuario1.ForeColor = System.Drawing.Color.Black
        Me.Usuario1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.Usuario1.Location = New System.Drawing.Point(3, 438)
        Me.Usuario1.Name = "Usuario1"
        Me.Usuario1.Size = New System.Drawing.Size(614, 74)
        Me.Usuario1.TabIndex = 0
        Me.Usuario1.TabStop = False
        Me.Usuario1.Text = ""
        '
        'btnSave
        '
        Me.btnSave.Font = New System.Drawing.Font("", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.Location = New System.Drawing.Point(520, 46)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(74, 22)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = ""
        '
        'txtAdd
        '
        Me.txtAdd.Font = New System.Drawing.Font("", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAdd.Location = New System.Drawing.Point(20, 21)
        Me.txtAdd.MaxLength = 250
        Me.txtAdd.Name = "txtAdd"
        Me.txtAdd.Size = New System.Drawing.Size(574, 21)
        Me.txtAdd.TabIndex = 0
        Me.txtAdd.Text = ""
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(541, 517)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = ""
        '
        'Comment
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(620, 546)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Usuario1)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.Usuario2)
        Me.Controls.Add(Me.GroupBox3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Name = "Comment"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = ""
        Me.GroupBox3.ResumeLayout(False)
        Me.Usuario2.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.Usuario1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
