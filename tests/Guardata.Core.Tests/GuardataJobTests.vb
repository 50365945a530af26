Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports Cfdi32 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2
Imports Cfdi33 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3

''' <summary>
''' A project whose databases are the SQL Server stand-in's, with Guardata's books made by its
''' installer's book step and the company's record in its company book.
''' </summary>
Public Class GuardataProject
    Implements IDisposable

    Public Const CompanyRfc As String = "AAA010101AAA"
    Public ReadOnly Sql As New SqlServerStandIn()

    Public Sub New()
        [GLOBAL].CONFIG = Sql.Config()
        [GLOBAL].CONFIG.CONN_STRING_BOOK = [GLOBAL].CONFIG.SystemConnectionString
        [GLOBAL].gUsuario = New LORVAVEX.EVRERA.Classes.CLS_USUARIO With {.ID = 1, .Login = "admin", .Nombre = "Administrador", .Iniciales = "ADM"}
        Call New GuardataBooks().ExecuteAssemblyBookStructure()
        Dim Company As String = New CLS_MAESTRA().GetHeaderTableName(CLS_CompaniaBAL.BookName)
        SqlHelper.ExecuteNonQuery(String.Format("INSERT INTO [{0}] (Num_Doc, CVE_ENC, registeredCode, registeredName) VALUES (1, 1, '{1}', 'Empresa de pruebas')", Company, CompanyRfc),
                                  [GLOBAL].CONFIG.SystemConnectionString)
    End Sub

    ''' <summary>
    ''' Guardata's books as its installer makes them (its book step; its later steps stop at the report
    ''' scripts, hidden strings).
    ''' </summary>
    Private Class GuardataBooks
        Inherits LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure
        Public Overrides Function GetAssemblyName() As String
            Return LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_Guardata.m_AssemblyName
        End Function
        Public Overrides Function GetDefaultBookStruct() As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)
            Return New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_Guardata().GetDefaultBookStruct()
        End Function
    End Class

    Public Sub Dispose() Implements IDisposable.Dispose
        Sql.Dispose()
    End Sub
End Class

''' <summary>
''' Guardata.Core's jobs on a project: the import's origin rule and the SQL
''' functions its reports use. The XML import itself stops for want of hidden text (README).
''' </summary>
Public Class GuardataJobTests
    Implements IClassFixture(Of GuardataProject)

    Public Sub New(ByVal Project As GuardataProject)
    End Sub

    ''' <summary>The origin rule: issued by the company, a client's receipt; received, a supplier's; else refused.</summary>
    <Fact>
    Public Sub TheOriginOfAReceiptFollowsTheCompanysRfc()
        Dim IoXml As New CLS_IoXMLBAL
        IoXml.FacturakInfo.Rfc = GuardataProject.CompanyRfc
        Dim Receipt As New Cfdi33.Comprobante With {
            .Emisor = New Cfdi33.ComprobanteEmisor With {.Rfc = GuardataProject.CompanyRfc},
            .Receptor = New Cfdi33.ComprobanteReceptor With {.Rfc = "XAXX010101000"}}
        Assert.Equal("Clientes", IoXml.GetComprobanteOrigen3_3(Receipt))

        Receipt.Emisor.Rfc = "BBB010101BBB"
        Receipt.Receptor.Rfc = GuardataProject.CompanyRfc
        Assert.Equal("Proveedores", IoXml.GetComprobanteOrigen3_3(Receipt))

        Receipt.Receptor.Rfc = "CCC010101CCC"
        Assert.Contains("no fue emitido", Assert.ThrowsAny(Of Exception)(Function() IoXml.GetComprobanteOrigen3_3(Receipt)).Message)
    End Sub

    ''' <summary>The report functions: amounts signed by origin and kind and converted at the exchange rate; month names as sortable keys.</summary>
    <Fact>
    Public Sub TheReportFunctionsSignAndConvertAmounts()
        Dim Maestra As New CLS_gMaestraBAL With {.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString}
        Maestra.VerifyDefaultFunctions()
        Maestra.VerifyDefaultFunctions()

        Dim Value = Function(Sql As String) SqlHelper.ExecuteScalar("SELECT " & Sql, [GLOBAL].CONFIG.SystemConnectionString)
        Assert.Equal(-1750.0, Convert.ToDouble(Value("dbo.FN_GETVALUECONVERTED('Clientes', 'Egreso', 'USD', 17.5, 100)")))
        Assert.Equal(-100.0, Convert.ToDouble(Value("dbo.FN_GETVALUECONVERTED('Proveedores', 'Ingreso', 'MXN', 17.5, 100)")))
        Assert.Equal(0.0, Convert.ToDouble(Value("dbo.FN_GETVALUECONVERTED('Clientes', 'Ingreso', 'USD', 17.5, NULL)")))
        Assert.Equal("03-Marzo", Value("dbo.FN_GETMONTH_NUMNAME('marzo')").ToString())
        Assert.Equal("99-INDEFINIDO", Value("dbo.FN_GETMONTH_NUMNAME('03')").ToString())
    End Sub

    ''' <summary>The import's master record of a 3.3 invoice: Iva is the VAT transfer, not the IEPS one listed before it.</summary>
    <Fact>
    Public Sub TheIvaOfAnInvoiceIsItsVatTransfer()
        Dim Xml As String = Path.Combine(Path.GetTempPath(), "gdc_" & Guid.NewGuid().ToString("N") & ".xml")
        File.WriteAllText(Xml, "<?xml version=""1.0"" encoding=""UTF-8""?>" &
            "<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/3"" xmlns:tfd=""http://www.sat.gob.mx/TimbreFiscalDigital"" Version=""3.3"" Fecha=""2018-03-01T10:00:00"" SubTotal=""1000.00"" Total=""1248.00"" TipoDeComprobante=""I"">" &
            "<cfdi:Emisor Rfc=""AAA010101AAA"" Nombre=""Empresa de pruebas""/><cfdi:Receptor Rfc=""XAXX010101000"" UsoCFDI=""G03""/>" &
            "<cfdi:Impuestos TotalImpuestosTrasladados=""248.00""><cfdi:Traslados>" &
            "<cfdi:Traslado Impuesto=""003"" TipoFactor=""Tasa"" TasaOCuota=""0.080000"" Importe=""80.00""/>" &
            "<cfdi:Traslado Impuesto=""002"" TipoFactor=""Tasa"" TasaOCuota=""0.160000"" Importe=""168.00""/>" &
            "</cfdi:Traslados></cfdi:Impuestos>" &
            "<cfdi:Complemento><tfd:TimbreFiscalDigital Version=""1.1"" UUID=""6F1A2B3C-0000-4000-8000-000000000001"" FechaTimbrado=""2018-03-01T10:05:00"" SelloCFD=""A"" NoCertificadoSAT=""20001000000300022323"" SelloSAT=""B""/></cfdi:Complemento>" &
            "</cfdi:Comprobante>")
        Try
            Dim Master = New CLS_IoXMLBAL().CreategComprobanteObject3_3(Nothing, Cfdi33.Comprobante.LoadFromFile(Xml), Xml)
            Assert.Equal(168.0, Master.Iva)
        Finally
            File.Delete(Xml)
        End Try
    End Sub

    ''' <summary>The import's record of a 3.2 invoice that gives neither the issuer's fiscal address nor the receiver's address (both optional).</summary>
    <Fact>
    Public Sub A32InvoiceWithoutAddressesIsRead()
        Dim Xml As String = Path.Combine(Path.GetTempPath(), "gdc_" & Guid.NewGuid().ToString("N") & ".xml")
        File.WriteAllText(Xml, "<?xml version=""1.0"" encoding=""UTF-8""?>" &
            "<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/3"" xmlns:tfd=""http://www.sat.gob.mx/TimbreFiscalDigital"" version=""3.2"" fecha=""2016-03-01T10:00:00"" subTotal=""100.00"" total=""116.00"" tipoDeComprobante=""ingreso"">" &
            "<cfdi:Emisor rfc=""AAA010101AAA"" nombre=""Empresa de pruebas""/><cfdi:Receptor rfc=""XAXX010101000""/>" &
            "<cfdi:Conceptos><cfdi:Concepto cantidad=""2"" unidad=""Pieza"" descripcion=""Producto"" valorUnitario=""50.00"" importe=""100.00""/></cfdi:Conceptos>" &
            "<cfdi:Impuestos totalImpuestosTrasladados=""16.00""><cfdi:Traslados><cfdi:Traslado impuesto=""IVA"" tasa=""16.00"" importe=""16.00""/></cfdi:Traslados></cfdi:Impuestos>" &
            "<cfdi:Complemento><tfd:TimbreFiscalDigital version=""1.0"" UUID=""6F1A2B3C-0000-4000-8000-000000000002"" FechaTimbrado=""2016-03-01T10:05:00"" selloCFD=""A"" noCertificadoSAT=""20001000000300022323"" selloSAT=""B""/></cfdi:Complemento>" &
            "</cfdi:Comprobante>")
        Try
            Dim Record = CLS_IoXMLBAL.CreategComprobanteObject(Nothing, Cfdi32.Comprobante.LoadFromFile(Xml), Xml)
            Assert.Equal("6F1A2B3C-0000-4000-8000-000000000002", Record.UUID)
            Assert.Equal(16.0, Record.Iva)
            Assert.Single(Record.Detalle)
        Finally
            File.Delete(Xml)
        End Try
    End Sub

End Class
