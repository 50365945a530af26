Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer

''' <summary>
''' The response file that activates a series, written into the folder it is given.
''' </summary>
Public Class SeriesResponseFileTests

    <Fact>
    Public Sub TheFileIsWrittenIntoAFolderWhoseNameHasAHyphen()
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "series-" & Guid.NewGuid().ToString("N"))
        Dim Serie As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_SerieInfo With {.Rfc = "AAA010101AAA", .Serie = "A", .ApprovalNumber = 1, .ApprovalYear = 2010, .FirstFolio = 1, .LastFolio = 100}
        Try
            Assert.Equal(1, CLS_SerieBAL.CreateResponseSerieFile("Serie-A.lf", Serie, 0, 0, Folder))
            Assert.True(File.Exists(Path.Combine(Folder, "SerieA.lf")))
        Finally
            If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        End Try
    End Sub
End Class
