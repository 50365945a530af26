' Handlers for a results form: two toolbar buttons export the results grid or the details grid to
' Excel and open the file, and the results view paints rows whose status is cancelled in red.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraReports
Imports DevExpress.XtraReports.UI
Imports Oracle.ManagedDataAccess.Client
Imports LORVAVEX.PROVEEDOR.MD
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.CommonCore.v1._3._0._22.Classes
Imports LORVAVEX.MINETRA.Satelites.NorlaVik.v1._3._0._22

Namespace Forms
Public Class Visor_FenreVik
    Private Sub BarButtonItemExportar_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemExportar.ItemClick
        ' Exports the results grid; the details button below uses the same helper with the other
        ' grid.
        WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(GridControlResultados)
    End Sub

    Private Sub GridView1_RowStyle(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles GridView1.RowStyle
        Dim GridView As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        Dim Cancel As String = ""

        ' Any failure while reading the status leaves Cancel empty, so that row keeps its default
        ' appearance.
        Try
            If GridView.IsDataRow(e.RowHandle) Then
                Cancel = GridView1.GetRowCellValue(e.RowHandle, GridView1.Columns("Estatus").ToString)
            End If
        Catch ex As Exception

        End Try

        ' Group rows and other non-data handles are skipped, so only real records can turn red.
        If GridView.IsDataRow(e.RowHandle) Then
            ' Only an exact match on "Cancelado" triggers the highlight.
            If Cancel = "Cancelado" Then
                e.Appearance.BackColor = Color.Red

            End If

        End If
    End Sub

    Private Sub BarButtonItemExportarDetalles_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemExportarDetalles.ItemClick
        WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(GridControlDetalles)
    End Sub
End Class
End Namespace
