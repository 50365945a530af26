' Form loading fills the controls and then reads the configuration, and any exception from either
' step is shown in an error message box instead of propagating.
Namespace Forms.DIOT
    Partial Public Class DiotReportForm2
        Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

        Private WithEvents FacturasGridView As DevExpress.XtraGrid.Views.Grid.GridView

        Private Sub xGDP100010_Load(sender As Object, e As EventArgs)
            Try
                LoadControls()
                GetConfig()
            Catch ex As Exception
                ' The handler name prefixes the exception text, so the message shows which event
                ' failed.
                MessageBox.Show($"xGDP100010_Load: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub
    End Class
End Namespace
