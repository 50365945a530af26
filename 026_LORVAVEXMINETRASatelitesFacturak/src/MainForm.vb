' Lets a user run test actions: one button fills a series record with fixed values and sends it
' through the business layer's folio request, and another opens a second form modally.
Imports DevExpress.LookAndFeel
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Public Class MainForm

    Private Sub ButtonGenerarBCDInserts_Click(sender As Object, e As EventArgs) Handles ButtonGenerarBCDInserts.Click
        Try
            Dim serieBAL As New CLS_SerieBAL
            Dim serieInfo As New CLS_SerieInfo
            serieInfo.Rfc = "TEST800101AB1"
            serieInfo.Serie = "CON"
            serieInfo.ApprovalNumber = 999
            serieInfo.ApprovalYear = 2009
            serieInfo.FirstFolio = 1
            serieInfo.NextFolio = 1
            serieInfo.LastFolio = 2
            ' Any exception from building or sending the request is caught below and only its
            ' message is shown, so the form stays open.
            serieBAL.SendFoliosRequest(serieInfo)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub ButtonInsertsCSD_Click(sender As Object, e As EventArgs) Handles ButtonInsertsCSD.Click
        Dim dialog As New SecondForm
        dialog.ShowDialog()
    End Sub

    Private Sub btnSolicitarFolios_Click(sender As Object, e As EventArgs) Handles btnSolicitarFolios.Click

    End Sub
End Class
