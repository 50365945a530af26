<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DataTableViewerForm
    Inherits DevExpress.XtraEditors.XtraForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lstResultados = New System.Windows.Forms.ListView()
        Me.SuspendLayout()
        '
        'lstResultados
        '
        Me.lstResultados.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstResultados.Location = New System.Drawing.Point(0, 0)
        Me.lstResultados.Name = "lstResultados"
        Me.lstResultados.Size = New System.Drawing.Size(681, 380)
        Me.lstResultados.TabIndex = 0
        Me.lstResultados.UseCompatibleStateImageBehavior = False
        Me.lstResultados.View = System.Windows.Forms.View.Details
        '
        'frmDetalle
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(681, 380)
        Me.Controls.Add(Me.lstResultados)
        Me.Name = "frmDetalle"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Detalle de Resultados"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lstResultados As ListView
End Class
