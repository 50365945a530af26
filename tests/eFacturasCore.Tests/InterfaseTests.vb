Imports LORVAVEX.MINETRA.Satelites.Facturak

''' <summary>
''' The file interface (CLS_InterfaseBAL): a processed header file goes into the input folder's
''' year-month and series folder, where one of the same name already stands.
''' </summary>
Public Class InterfaseTests

    <Fact>
    Public Sub AProcessedFileReplacesOneOfTheSameNameAndKeepsItAsBackup()
        Dim Input As String = Path.Combine(Path.GetTempPath(), "efci_" & Guid.NewGuid().ToString("N"))
        MOD_General.gSystemConfig.InputDirectory = Input
        Dim Fecha As New DateTime(2024, 3, 5)
        Dim Target As String = Path.Combine(Input, "202403", "A")
        Directory.CreateDirectory(Target)
        File.WriteAllText(Path.Combine(Target, "F1.csv"), "anterior")
        Dim Source As String = Path.Combine(Input, "F1.csv")
        File.WriteAllText(Source, "nuevo")

        Call New BusinessLayer.Interfase.CLS_InterfaseBAL().RelocateSourceFilesTo(New CLS_FileInfo With {.FileName = "F1", .Fecha = Fecha, .FolioSerie = "A", .FileEncabezado = Source})

        Assert.False(File.Exists(Source))
        Assert.Equal("nuevo", File.ReadAllText(Path.Combine(Target, "F1.csv")))
        Assert.Equal("anterior", File.ReadAllText(Path.Combine(Target, "F1reemplazo.csv")))
    End Sub
End Class
