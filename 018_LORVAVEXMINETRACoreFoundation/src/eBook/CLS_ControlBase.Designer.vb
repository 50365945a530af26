Namespace eBook
Partial Public Class CLS_ControlBase

    Private Sub InitializeComponent()
        '
        'ControlBase
        '
        Me.Name = "ControlBase"
        Me.Size = New System.Drawing.Size(200, 32)

    End Sub
End Class
End Namespace
