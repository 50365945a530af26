<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ButtonGenerarBCDInserts = New System.Windows.Forms.Button()
        Me.ButtonInsertsCSD = New System.Windows.Forms.Button()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.btnSolicitarFolios = New DevExpress.XtraEditors.SimpleButton()
        Me.SuspendLayout()
        '
        'ButtonGenerarBCDInserts
        '
        Me.ButtonGenerarBCDInserts.Location = New System.Drawing.Point(77, 43)
        Me.ButtonGenerarBCDInserts.Name = "ButtonGenerarBCDInserts"
        Me.ButtonGenerarBCDInserts.Size = New System.Drawing.Size(119, 39)
        Me.ButtonGenerarBCDInserts.TabIndex = 0
        Me.ButtonGenerarBCDInserts.Text = "ButtonGenerarBCDInserts"
        Me.ButtonGenerarBCDInserts.UseVisualStyleBackColor = True
        '
        'ButtonInsertsCSD
        '
        Me.ButtonInsertsCSD.Location = New System.Drawing.Point(80, 104)
        Me.ButtonInsertsCSD.Name = "ButtonInsertsCSD"
        Me.ButtonInsertsCSD.Size = New System.Drawing.Size(115, 29)
        Me.ButtonInsertsCSD.TabIndex = 1
        Me.ButtonInsertsCSD.Text = "ButtonInsertsCSD"
        Me.ButtonInsertsCSD.UseVisualStyleBackColor = True
        '
        'btnSolicitarFolios
        '
        Me.btnSolicitarFolios.LookAndFeel.SkinName = "VS2010"
        Me.btnSolicitarFolios.Location = New System.Drawing.Point(80, 139)
        Me.btnSolicitarFolios.Name = "btnSolicitarFolios"
        Me.btnSolicitarFolios.Size = New System.Drawing.Size(115, 23)
        Me.btnSolicitarFolios.TabIndex = 2
        Me.btnSolicitarFolios.Text = "btnSolicitarFolios"
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 262)
        Me.Controls.Add(Me.btnSolicitarFolios)
        Me.Controls.Add(Me.ButtonInsertsCSD)
        Me.Controls.Add(Me.ButtonGenerarBCDInserts)
        Me.Name = "Form3"
        Me.Text = "Form3"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ButtonGenerarBCDInserts As System.Windows.Forms.Button
    Friend WithEvents ButtonInsertsCSD As System.Windows.Forms.Button
    Friend WithEvents btnSolicitarFolios As DevExpress.XtraEditors.SimpleButton
    Private WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
End Class
