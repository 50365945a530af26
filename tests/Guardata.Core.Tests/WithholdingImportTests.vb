Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer

''' <summary>
''' The import's reading of a withholding document (its root is Retenciones, not Comprobante).
''' </summary>
Public Class WithholdingImportTests
    Implements IClassFixture(Of GuardataProject)

    Public Sub New(ByVal Project As GuardataProject)
    End Sub

    <Fact>
    Public Sub AWithholdingDocumentIsRead()
        Dim Xml As String = Path.Combine(Path.GetTempPath(), "gdc_" & Guid.NewGuid().ToString("N") & ".xml")
        File.WriteAllText(Xml, "<?xml version=""1.0"" encoding=""UTF-8""?>" &
            "<retenciones:Retenciones xmlns:retenciones=""http://www.sat.gob.mx/esquemas/retencionpago/1"" Version=""1.0"" FolioInt=""R-1"" FechaExp=""2018-03-01T10:00:00"">" &
            "<retenciones:Emisor RFCEmisor=""AAA010101AAA"" NomDenRazSocE=""Empresa de pruebas""/>" &
            "<retenciones:Receptor><retenciones:Nacional RFCRecep=""XAXX010101000""/></retenciones:Receptor>" &
            "<retenciones:Periodo MesIni=""1"" MesFin=""1"" Ejerc=""2018""/>" &
            "<retenciones:Totales montoTotOperacion=""100"" montoTotGrav=""100"" montoTotExent=""0"" montoTotRet=""10""/>" &
            "</retenciones:Retenciones>")
        Dim Table As New DataTable
        For Each Name In {"FullFileName", "FileName", "Folio", "IsValid", "ResultMessage", "Xml", "Origen", "IdBitacora"}
            Table.Columns.Add(Name)
        Next
        Try
            Dim Row = New CLS_IoXMLBAL().GetXmlFileInfo("", Xml, Path.GetTempPath(), Table, Nothing)
            Assert.Equal("R-1", Row("Folio").ToString())
            Assert.Equal("", Row("ResultMessage").ToString())
        Finally
            File.Delete(Xml)
        End Try
    End Sub

End Class
