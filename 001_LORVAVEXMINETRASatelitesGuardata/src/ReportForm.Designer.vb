<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportForm
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cacheReporte As CrystalDecisions.ReportSource.CachedReport

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cacheReporte = New CrystalDecisions.ReportSource.CachedReport()
        Me.SuspendLayout()
        '
        'ReportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Name = Global.StringLookup.a(1663587731)
        Me.Text = Global.StringLookup.a(1663587731)
        Me.ResumeLayout(False)

    End Sub
End Class
