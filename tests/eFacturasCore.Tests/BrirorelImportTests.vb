Imports LORVAVEX.MINETRA.Satelites.Facturak

''' <summary>
''' The Brirorel XML import (CLS_BrirorelDAO.ImportDocuments): a file of the input folder that
''' cannot be read is a per-file error, and the import goes on.
''' </summary>
Public Class BrirorelImportTests

    <Fact>
    Public Sub AnUnreadableXmlFileDoesNotStopTheImport()
        Dim Input As String = Path.Combine(Path.GetTempPath(), "efcbri_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Input)
        File.WriteAllText(Path.Combine(Input, "A1.xml"), "factura")
        MOD_General.gSystemConfig.InputDirectory = Input

        Assert.Null(Record.Exception(Sub() Call New DataLayer.Interfaces.CLS_BrirorelDAO().ImportDocuments()))
    End Sub
End Class
