''' <summary>
''' Splash window shown while the program starts. The start-up code writes what it is doing in
''' lblInfo.
''' </summary>
Public Class SP100011
    Inherits DevExpress.XtraEditors.XtraForm

    Public WithEvents lblInfo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblProduct As DevExpress.XtraEditors.LabelControl

    Public Sub New()
        lblProduct = New DevExpress.XtraEditors.LabelControl()
        lblInfo = New DevExpress.XtraEditors.LabelControl()
        SuspendLayout()
        lblProduct.Appearance.Font = New Font("Tahoma", 14.0!, FontStyle.Bold)
        lblProduct.Location = New Point(24, 40)
        lblProduct.Name = "lblProduct"
        lblProduct.Text = Application.ProductName
        lblInfo.Location = New Point(24, 150)
        lblInfo.Name = "lblInfo"
        lblInfo.Text = String.Empty
        ClientSize = New Size(420, 190)
        Controls.Add(lblProduct)
        Controls.Add(lblInfo)
        FormBorderStyle = FormBorderStyle.None
        Name = "SP100011"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        TopMost = True
        ResumeLayout(False)
    End Sub

End Class
