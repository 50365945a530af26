Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Business.VerifyModules
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Entities.Response

''' <summary>The updater's product catalog when the download server cannot be reached.</summary>
Public Class UpdaterCatalogTests

    ''' <summary>A failed download keeps the catalog copy already on disk, and its products are read from it.</summary>
    <Fact>
    Public Sub OfflineCatalogKeepsTheCopyOnDisk()
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "updater-" & Guid.NewGuid().ToString("N"))
        GlobalProperties.RootDownloadPath = Folder
        GlobalProperties.LogsPathRoot = Folder
        Try
            Dim Catalog As New CheckUpdateProductsFile()
            Using SW As New StreamWriter(Path.Combine(Folder, "WebService", "Modulos.xml"))
                Dim Serializer As New Xml.Serialization.XmlSerializer(GetType(List(Of Product)))
                Serializer.Serialize(SW, New List(Of Product) From {New Product With {.Name = "Facturak", .Version = "1.0.0.0"}})
            End Using

            Assert.Equal("Facturak", Catalog.GetProducts().Single().Name)
        Finally
            Directory.Delete(Folder, True)
        End Try
    End Sub
End Class
