Namespace Forms
Partial Class Nota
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

    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents txt_Nota As System.Windows.Forms.TextBox
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btn_Cancel = New System.Windows.Forms.Button
        Me.txt_Nota = New System.Windows.Forms.TextBox
        Me.btn_OK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btn_Cancel
        '
        Me.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Cancel.Font = New System.Drawing.Font(ChrW(80) + ChrW(117) + ChrW(110) + _
            ChrW(116) + ChrW(97) + ChrW(32) + ChrW(67) + ChrW(111) + ChrW(114) + ChrW(114) + _
            ChrW(105) + ChrW(101) + ChrW(110) + ChrW(116) + ChrW(101), 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cancel.Location = New System.Drawing.Point(104, 128)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(88, 24)
        Me.btn_Cancel.TabIndex = 2
        Me.btn_Cancel.Text = "Cancelar (ESC)"
        '
        'txt_Nota
        '
        Me.txt_Nota.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.txt_Nota.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Nota.Dock = System.Windows.Forms.DockStyle.Top
        Me.txt_Nota.Font = New System.Drawing.Font(ChrW(80) + ChrW(117) + ChrW(110) + _
            ChrW(116) + ChrW(97) + ChrW(32) + ChrW(67) + ChrW(111) + ChrW(114) + ChrW(114) + _
            ChrW(105) + ChrW(101) + ChrW(110) + ChrW(116) + ChrW(101), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Nota.Location = New System.Drawing.Point(0, 0)
        Me.txt_Nota.MaxLength = 600
        Me.txt_Nota.Multiline = True
        Me.txt_Nota.Name = "txt_Nota"
        Me.txt_Nota.Size = New System.Drawing.Size(258, 104)
        Me.txt_Nota.TabIndex = 1
        Me.txt_Nota.Text = ""
        '
        'btn_OK
        '
        Me.btn_OK.Font = New System.Drawing.Font(ChrW(80) + ChrW(117) + ChrW(110) + _
            ChrW(116) + ChrW(97) + ChrW(32) + ChrW(67) + ChrW(111) + ChrW(114) + ChrW(114) + _
            ChrW(105) + ChrW(101) + ChrW(110) + ChrW(116) + ChrW(101), 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_OK.Location = New System.Drawing.Point(8, 128)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(88, 24)
        Me.btn_OK.TabIndex = 3
        Me.btn_OK.Text = "Aceptar (ENTER)"
        '
        'Nota
        '
        Me.AcceptButton = Me.btn_OK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.CancelButton = Me.btn_Cancel
        Me.ClientSize = New System.Drawing.Size(258, 104)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.txt_Nota)
        Me.Controls.Add(Me.btn_Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Nota"
        Me.Text = "Nota"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
