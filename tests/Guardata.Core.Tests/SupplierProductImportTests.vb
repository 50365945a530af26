Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer

''' <summary>
''' The import's new supplier products of a 3.3 invoice, read inside the import's transaction.
''' </summary>
Public Class SupplierProductImportTests
    Implements IClassFixture(Of GuardataProject)

    Public Sub New(ByVal Project As GuardataProject)
    End Sub

    <Fact>
    Public Sub AConceptCodeWithAnApostropheIsRead()
        Dim Xml As String = Path.Combine(Path.GetTempPath(), "gdc_" & Guid.NewGuid().ToString("N") & ".xml")
        File.WriteAllText(Xml, "<?xml version=""1.0"" encoding=""UTF-8""?>" &
            "<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/3"" Version=""3.3"" Fecha=""2018-03-01T10:00:00"" SubTotal=""100.00"" Total=""116.00"" TipoDeComprobante=""I"">" &
            "<cfdi:Emisor Rfc=""BBB010101BBB"" Nombre=""Proveedor de pruebas""/><cfdi:Receptor Rfc=""AAA010101AAA"" UsoCFDI=""G03""/>" &
            "<cfdi:Conceptos><cfdi:Concepto ClaveProdServ=""01010101"" NoIdentificacion=""O'BRIEN-1"" Cantidad=""1"" ClaveUnidad=""H87"" Unidad=""Pieza"" Descripcion=""Producto"" ValorUnitario=""100.00"" Importe=""100.00""/></cfdi:Conceptos>" &
            "</cfdi:Comprobante>")
        Dim Transaction As New CLS_SqlCommandWithTransaction([GLOBAL].CONFIG.SystemConnectionString)
        Try
            Dim Products = New CLS_AdditionalComponentsBAL.eProductSupplier().GetProductSupplierFromXML(Xml, Transaction)
            Assert.Equal(1, Products.HeaderTable.Rows.Count)
            Assert.Equal("O'BRIEN-1", Products.HeaderTable.Rows(0)("Clave").ToString())
        Finally
            Transaction.RollBackTransaction()
            File.Delete(Xml)
        End Try
    End Sub

End Class
