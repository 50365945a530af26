''' <summary>
''' Narrow bar at the side of the main window with the button that opens the product manager,
''' where the satellite products are installed and updated. ProductsFormClosed tells the window
''' when the manager has closed, so that it can reload the menus the products added.
''' </summary>
Public Class XtraMinetraToolBar
    Inherits DevExpress.XtraEditors.XtraUserControl

    Public Event ProductsFormClosed()

    Friend WithEvents ProductsButton As DevExpress.XtraEditors.SimpleButton

    Public Sub New()
        ProductsButton = New DevExpress.XtraEditors.SimpleButton()
        SuspendLayout()
        ProductsButton.Dock = DockStyle.Top
        ProductsButton.Name = "ProductsButton"
        ProductsButton.Size = New Size(47, 47)
        ProductsButton.Text = "Productos"
        ProductsButton.ToolTip = "Productos"
        Controls.Add(ProductsButton)
        Name = "XtraMinetraToolBar"
        Size = New Size(47, 300)
        ResumeLayout(False)
    End Sub

    Private Sub ProductsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ProductsButton.Click
        Try
            Dim chkNet As New LORVAVEX.MINETRA.WinForms.Chk_Net.CLS_ChkNet()
            chkNet.ExecuteSatelliteManagmentForm()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Productos", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            RaiseEvent ProductsFormClosed()
        End Try
    End Sub

End Class
