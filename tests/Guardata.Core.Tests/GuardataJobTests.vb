Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.DIOT
Imports Cfdi33 = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3

''' <summary>
''' A project whose databases are the SQL Server stand-in's, with Guardata's books made by its
''' installer (as the satellite installer runs it) and the company's record in its company book.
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
    ''' Guardata's books as its installer makes them (its book step); the installer's later steps stop at
    ''' the report scripts, which are hidden strings (README, "Hidden strings").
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

    ''' <summary>A stamped CFDI 3.3 of one line of 1000 with 16 % VAT, written to a new file.</summary>
    Public Shared Function WriteCfdi(ByVal Issuer As String, ByVal Receiver As String, ByVal Uuid As String) As FileInfo
        Dim Xml As String = "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<cfdi:Comprobante xmlns:cfdi=""http://www.sat.gob.mx/cfd/3"" xmlns:tfd=""http://www.sat.gob.mx/TimbreFiscalDigital"" Version=""3.3"" Serie=""A"" Folio=""7"" " &
            "Fecha=""2024-03-05T10:00:00"" FormaPago=""03"" SubTotal=""1000.00"" Moneda=""MXN"" Total=""1160.00"" TipoDeComprobante=""I"" MetodoPago=""PUE"" " &
            "LugarExpedicion=""06000"" NoCertificado=""00001000000400000001"" Sello="""" Certificado="""">" &
            "<cfdi:Emisor Rfc=""" & Issuer & """ Nombre=""Emisor"" RegimenFiscal=""601""/>" &
            "<cfdi:Receptor Rfc=""" & Receiver & """ Nombre=""Receptor"" UsoCFDI=""G03""/>" &
            "<cfdi:Conceptos><cfdi:Concepto ClaveProdServ=""84111506"" Cantidad=""1"" ClaveUnidad=""E48"" Descripcion=""Servicio"" ValorUnitario=""1000.00"" Importe=""1000.00"">" &
            "<cfdi:Impuestos><cfdi:Traslados><cfdi:Traslado Base=""1000.00"" Impuesto=""002"" TipoFactor=""Tasa"" TasaOCuota=""0.160000"" Importe=""160.00""/></cfdi:Traslados></cfdi:Impuestos>" &
            "</cfdi:Concepto></cfdi:Conceptos>" &
            "<cfdi:Impuestos TotalImpuestosTrasladados=""160.00""><cfdi:Traslados><cfdi:Traslado Impuesto=""002"" TipoFactor=""Tasa"" TasaOCuota=""0.160000"" Importe=""160.00""/></cfdi:Traslados></cfdi:Impuestos>" &
            "<cfdi:Complemento><tfd:TimbreFiscalDigital Version=""1.1"" UUID=""" & Uuid & """ FechaTimbrado=""2024-03-05T10:01:00"" RfcProvCertif=""SAT970701NN3"" " &
            "SelloCFD="""" NoCertificadoSAT=""00001000000400000002"" SelloSAT=""""/></cfdi:Complemento></cfdi:Comprobante>"
        Dim File As New FileInfo(Path.Combine(Path.GetTempPath(), Uuid & ".xml"))
        IO.File.WriteAllText(File.FullName, Xml)
        Return File
    End Function

    ''' <summary>Imports the files as the bulk XML import of the Guardata program does (none cancelled).</summary>
    Public Shared Sub Import(ByVal ParamArray Files As FileInfo())
        Dim DicFiles As New Dictionary(Of FileInfo, String)
        For Each File As FileInfo In Files
            DicFiles.Add(File, "0")
        Next
        Dim IoXml As New CLS_IoXMLBAL With {.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString}
        IoXml.ImportarXMLBULKAndStatus(New CLS_BackgroundCallBack(), DicFiles, False)
    End Sub

    ''' <summary>The rows of gMaestra, Guardata's book of imported receipts, with this UUID.</summary>
    Public Shared Function Maestra(ByVal Uuid As String) As DataTable
        Dim Table As String = New CLS_MAESTRA().GetHeaderTableName("gMaestra")
        Return SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM [{0}] WHERE Num_Doc > 0 AND UUID = '{1}'", Table, Uuid), [GLOBAL].CONFIG.SystemConnectionString)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Sql.Dispose()
    End Sub
End Class

''' <summary>
''' Guardata.Core's jobs on a project: the XML import of CFDIs into gMaestra, the DIOT built from
''' the imported suppliers' invoices, and the SQL functions its reports use.
''' </summary>
Public Class GuardataJobTests
    Implements IClassFixture(Of GuardataProject)

    Public Sub New(ByVal Project As GuardataProject)
    End Sub

    <Fact>
    Public Sub ACfdiOfTheCompanyIsImportedIntoGMaestraOnce()
        Dim Uuid As String = Guid.NewGuid().ToString().ToUpperInvariant()
        Dim File As FileInfo = GuardataProject.WriteCfdi(GuardataProject.CompanyRfc, "XAXX010101000", Uuid)

        GuardataProject.Import(File)
        GuardataProject.Import(File)

        Dim Rows As DataTable = GuardataProject.Maestra(Uuid)
        Assert.Equal(1, Rows.Rows.Count)
        Assert.Equal("Clientes", Rows.Rows(0)("Origen").ToString())
        Assert.Equal(1160D, Convert.ToDecimal(Rows.Rows(0)("Total")))
    End Sub

    <Fact>
    Public Sub ACfdiNeitherIssuedNorReceivedByTheCompanyIsNotImported()
        Dim Uuid As String = Guid.NewGuid().ToString().ToUpperInvariant()

        GuardataProject.Import(GuardataProject.WriteCfdi("BBB010101BBB", "CCC010101CCC", Uuid))

        Assert.Equal(0, GuardataProject.Maestra(Uuid).Rows.Count)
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

    <Fact>
    Public Sub TheDiotListsTheSuppliersPaidInvoicesOfTheMonth()
        Dim Uuid As String = Guid.NewGuid().ToString().ToUpperInvariant()
        GuardataProject.Import(GuardataProject.WriteCfdi("BBB010101BBB", GuardataProject.CompanyRfc, Uuid))
        Dim Diot As New CLS_DIOT_BAL

        Assert.True(Diot.GetFacturasDIOT() > 0)
        Dim Invoices As DataTable = Diot.GetFacturas(2024, 3, "Guardata")
        Dim Invoice As DataRow = Invoices.Select(String.Format("UUID = '{0}'", Uuid)).Single()

        Assert.Equal("BBB010101BBB", Invoice("RFC").ToString())
        Assert.Equal("04", Invoice("TipoTercero").ToString())
        Assert.Equal("PAGADO", Invoice("Pagado").ToString())
        Assert.Equal(160D, Convert.ToDecimal(Invoice("Iva16")))
        Assert.Empty(Diot.GetFacturas(2024, 4, "Guardata").Select(String.Format("UUID = '{0}'", Uuid)))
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

End Class
