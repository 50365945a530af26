Namespace Forms
Partial Class ayudaMultiple
    Inherits System.Windows.Forms.Form

    'Form invalida a Dispose para limpiar la lista de componentes.
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cboAyuda As System.Windows.Forms.CheckedListBox
    Friend WithEvents btAceptar As System.Windows.Forms.Button
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents BtNinguno As System.Windows.Forms.Button
    Friend WithEvents btTodos As System.Windows.Forms.Button

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btAceptar = New System.Windows.Forms.Button
        Me.btCancelar = New System.Windows.Forms.Button
        Me.cboAyuda = New System.Windows.Forms.CheckedListBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.BtNinguno = New System.Windows.Forms.Button
        Me.btTodos = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btAceptar
        '
        Me.btAceptar.Location = New System.Drawing.Point(8, 8)
        Me.btAceptar.Name = "btAceptar"
        Me.btAceptar.Size = New System.Drawing.Size(88, 24)
        Me.btAceptar.TabIndex = 1
        Me.btAceptar.Text = "Aceptar"
        '
        'btCancelar
        '
        Me.btCancelar.Location = New System.Drawing.Point(104, 8)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(88, 24)
        Me.btCancelar.TabIndex = 2
        Me.btCancelar.Text = "Cancelar"
        '
        'cboAyuda
        '
        Me.cboAyuda.CheckOnClick = True
        Me.cboAyuda.Location = New System.Drawing.Point(8, 8)
        Me.cboAyuda.Name = "cboAyuda"
        Me.cboAyuda.Size = New System.Drawing.Size(272, 228)
        Me.cboAyuda.TabIndex = 3
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.btAceptar)
        Me.Panel1.Controls.Add(Me.btCancelar)
        Me.Panel1.Location = New System.Drawing.Point(80, 269)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(200, 40)
        Me.Panel1.TabIndex = 4
        '
        'BtNinguno
        '
        Me.BtNinguno.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtNinguno.Location = New System.Drawing.Point(8, 237)
        Me.BtNinguno.Name = "BtNinguno"
        Me.BtNinguno.Size = New System.Drawing.Size(136, 24)
        Me.BtNinguno.TabIndex = 5
        Me.BtNinguno.Text = "Ninguno"
        '
        'btTodos
        '
        Me.btTodos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btTodos.Location = New System.Drawing.Point(144, 237)
        Me.btTodos.Name = "btTodos"
        Me.btTodos.Size = New System.Drawing.Size(136, 24)
        Me.btTodos.TabIndex = 6
        Me.btTodos.Text = "Todos"
        '
        'ayudaMultiple
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(288, 318)
        Me.ControlBox = False
        Me.Controls.Add(Me.btTodos)
        Me.Controls.Add(Me.BtNinguno)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cboAyuda)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ayudaMultiple"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Ayuda"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
