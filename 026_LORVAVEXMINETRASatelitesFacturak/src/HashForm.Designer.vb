<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HashForm
    Inherits DevExpress.XtraEditors.XtraForm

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
        Me.components = New System.ComponentModel.Container()
        Me.SetButton = New DevExpress.XtraEditors.SimpleButton()
        Me.SetInputBox = New System.Windows.Forms.TextBox()
        Me.SetHexBox = New System.Windows.Forms.TextBox()
        Me.SetResultBox = New System.Windows.Forms.TextBox()
        Me.SetLookAndFeel = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.SuspendLayout()
        '
        'SetButton
        '
        Me.SetButton.Location = New System.Drawing.Point(203, 37)
        Me.SetButton.Name = "btngenerar"
        Me.SetButton.Size = New System.Drawing.Size(191, 22)
        Me.SetButton.TabIndex = 0
        Me.SetButton.Text = "btngenerar"
        '
        'SetInputBox
        '
        Me.SetInputBox.Location = New System.Drawing.Point(26, 97)
        Me.SetInputBox.Name = "TextBox1"
        Me.SetInputBox.Size = New System.Drawing.Size(381, 21)
        Me.SetInputBox.TabIndex = 1
        '
        'SetHexBox
        '
        Me.SetHexBox.Location = New System.Drawing.Point(26, 134)
        Me.SetHexBox.Name = "TextBox2"
        Me.SetHexBox.Size = New System.Drawing.Size(380, 21)
        Me.SetHexBox.TabIndex = 2
        '
        'SetResultBox
        '
        Me.SetResultBox.Location = New System.Drawing.Point(30, 175)
        Me.SetResultBox.Name = "TextBox3"
        Me.SetResultBox.Size = New System.Drawing.Size(375, 21)
        Me.SetResultBox.TabIndex = 3
        '
        'SetLookAndFeel
        '
        Me.SetLookAndFeel.LookAndFeel.SkinName = "Metropolis Dark"
        '
        'HashForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(668, 493)
        Me.Controls.Add(Me.SetResultBox)
        Me.Controls.Add(Me.SetHexBox)
        Me.Controls.Add(Me.SetInputBox)
        Me.Controls.Add(Me.SetButton)
        Me.Name = "HashForm"
        Me.Text = "HashForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents SetButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SetInputBox As TextBox
    Friend WithEvents SetHexBox As TextBox
    Friend WithEvents SetResultBox As TextBox
    Friend WithEvents SetLookAndFeel As DevExpress.LookAndFeel.DefaultLookAndFeel
End Class
