using NorlaTix.Tests;
using System;
using System.Data;
using System.IO;
using System.Linq;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion;
using Xunit;

namespace AuditaNETCore.Tests
{
    /// <summary>
    /// The SAT import's loader (CLS_LoaderDataSet) reading CFDI files into its in-memory books, as the import does
    /// before its bulk copy, on the SQL Server stand-in (the master it checks for stored UUIDs).
    /// </summary>
    public class LoaderTests : IDisposable
    {
        private readonly SqlServerStandIn standIn = new SqlServerStandIn();
        private readonly string folder = Path.Combine(Path.GetTempPath(), "LoaderTests" + Guid.NewGuid().ToString("N"));
        private readonly CLS_LoaderDataSet loader;

        public LoaderTests()
        {
            string cs = standIn.ConnectionString("System");
            GLOBAL.CONFIG = new CLS_Config99("Lorvavex", Path.GetTempPath()) { SystemConnectionString = cs, PassConnectionString = standIn.ConnectionString("Pass") };
            GLOBAL.gUsuario = LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetUsuaurioByLogin_("admin");
            SqlHelper.ExecuteNonQuery("CREATE TABLE gMaestraSAT (Num_Doc INT, UUIDSAT NVARCHAR(50))", cs);
            SqlHelper.ExecuteNonQuery("CREATE TABLE gAgrupacionesSAT (Num_Doc INT, NombreSAT NVARCHAR(50), DescripcionSAT NVARCHAR(50), PrintFormaNameSAT NVARCHAR(50), "
                + "ParentIdSAT INT, OrigenSAT NVARCHAR(50), TipoComprobanteSAT NVARCHAR(20), IsDefaultSAT BIT)", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO gAgrupacionesSAT VALUES (3, 'Sin clasificar', '', '', 0, 'Clientes', 'i', 1)", cs);
            Directory.CreateDirectory(folder);
            loader = new CLS_LoaderDataSet();
            loader.SetConfig(null);
            loader.SetConfigImport(new CLS_LoaderSettings { FolderErrorsDefault = Path.Combine(folder, "errores"), TipoFecha = "", RFCCompany = "AAA010101AAA", KeepFiles = true });
            loader.SetLoaderQuery(cs, "gMaestraSAT", "UUIDSAT");
        }

        public void Dispose()
        {
            GLOBAL.CONFIG = null;
            standIn.Dispose();
            Directory.Delete(folder, true);
        }

        private DataSet Load(string name, string xml)
        {
            string path = Path.Combine(folder, name);
            File.WriteAllText(path, xml);
            return loader.LoadFile(path);
        }

        private const string Cfdi33 = "<?xml version=\"1.0\" encoding=\"UTF-8\"?>"
            + "<cfdi:Comprobante xmlns:cfdi=\"http://www.sat.gob.mx/cfd/3\" xmlns:tfd=\"http://www.sat.gob.mx/TimbreFiscalDigital\" Version=\"3.3\" Serie=\"A\" Folio=\"7\" "
            + "Fecha=\"2024-03-05T10:00:00\" SubTotal=\"300.00\" Total=\"316.00\" Moneda=\"MXN\" TipoDeComprobante=\"I\" FormaPago=\"01\" MetodoPago=\"PUE\" LugarExpedicion=\"64000\">"
            + "<cfdi:Emisor Rfc=\"AAA010101AAA\" Nombre=\"Yo\" RegimenFiscal=\"601\"/>"
            + "<cfdi:Receptor Rfc=\"BBB010101BBB\" Nombre=\"Cliente\" UsoCFDI=\"G03\"/>"
            + "<cfdi:Conceptos>"
            + "<cfdi:Concepto ClaveProdServ=\"01010101\" Cantidad=\"1\" ClaveUnidad=\"H87\" Descripcion=\"Tornillos\" ValorUnitario=\"100.00\" Importe=\"100.00\">"
            + "<cfdi:Impuestos><cfdi:Traslados><cfdi:Traslado Base=\"100.00\" Impuesto=\"002\" TipoFactor=\"Tasa\" TasaOCuota=\"0.160000\" Importe=\"16.00\"/></cfdi:Traslados></cfdi:Impuestos>"
            + "</cfdi:Concepto>"
            + "<cfdi:Concepto ClaveProdServ=\"01010101\" Cantidad=\"1\" ClaveUnidad=\"E48\" Descripcion=\"Libro\" ValorUnitario=\"200.00\" Importe=\"200.00\"/>"
            + "</cfdi:Conceptos>"
            + "<cfdi:Impuestos TotalImpuestosTrasladados=\"16.00\"><cfdi:Traslados><cfdi:Traslado Impuesto=\"002\" TipoFactor=\"Tasa\" TasaOCuota=\"0.160000\" Importe=\"16.00\"/></cfdi:Traslados></cfdi:Impuestos>"
            + "<cfdi:Complemento><tfd:TimbreFiscalDigital Version=\"1.1\" UUID=\"11111111-2222-3333-4444-555555555555\" FechaTimbrado=\"2024-03-05T10:05:00\" RfcProvCertif=\"SAT970701NN3\" SelloCFD=\"x\" NoCertificadoSAT=\"1\" SelloSAT=\"x\"/></cfdi:Complemento>"
            + "</cfdi:Comprobante>";

        private const string Nomina33 = "<?xml version=\"1.0\" encoding=\"UTF-8\"?>"
            + "<cfdi:Comprobante xmlns:cfdi=\"http://www.sat.gob.mx/cfd/3\" xmlns:tfd=\"http://www.sat.gob.mx/TimbreFiscalDigital\" xmlns:nomina12=\"http://www.sat.gob.mx/nomina12\" "
            + "Version=\"3.3\" Serie=\"N\" Folio=\"9\" Fecha=\"2024-03-15T10:00:00\" SubTotal=\"1500.00\" Total=\"1500.00\" Moneda=\"MXN\" TipoDeComprobante=\"N\" "
            + "FormaPago=\"99\" MetodoPago=\"PUE\" LugarExpedicion=\"64000\">"
            + "<cfdi:Emisor Rfc=\"AAA010101AAA\" Nombre=\"Yo\" RegimenFiscal=\"601\"/>"
            + "<cfdi:Receptor Rfc=\"CCC010101CCC\" Nombre=\"Jubilado\" UsoCFDI=\"P01\"/>"
            + "<cfdi:Conceptos><cfdi:Concepto ClaveProdServ=\"84111505\" Cantidad=\"1\" ClaveUnidad=\"ACT\" Descripcion=\"Pago de nómina\" ValorUnitario=\"1500.00\" Importe=\"1500.00\"/></cfdi:Conceptos>"
            + "<cfdi:Complemento>"
            + "<nomina12:Nomina Version=\"1.2\" TipoNomina=\"O\" FechaPago=\"2024-03-15\" FechaInicialPago=\"2024-03-01\" FechaFinalPago=\"2024-03-15\" NumDiasPagados=\"15\" TotalPercepciones=\"1500.00\">"
            + "<nomina12:Emisor RegistroPatronal=\"A1234567890\"/>"
            + "<nomina12:Receptor Curp=\"XEXX010101HNEXXXA4\" NumSeguridadSocial=\"12345678901\" FechaInicioRelLaboral=\"2000-01-01\" Antigüedad=\"P1255W\" TipoContrato=\"01\" "
            + "TipoRegimen=\"12\" NumEmpleado=\"15\" PeriodicidadPago=\"04\" ClaveEntFed=\"NLE\"/>"
            + "<nomina12:Percepciones TotalJubilacionPensionRetiro=\"1000.00\" TotalSueldos=\"500.00\" TotalGravado=\"500.00\" TotalExento=\"1000.00\">"
            + "<nomina12:Percepcion TipoPercepcion=\"039\" Clave=\"039\" Concepto=\"Pensión\" ImporteGravado=\"0.00\" ImporteExento=\"1000.00\"/>"
            + "<nomina12:Percepcion TipoPercepcion=\"038\" Clave=\"038\" Concepto=\"Ayuda\" ImporteGravado=\"500.00\" ImporteExento=\"0.00\"/>"
            + "<nomina12:JubilacionPensionRetiro TotalUnaExhibicion=\"1000.00\" IngresoAcumulable=\"0.00\" IngresoNoAcumulable=\"1000.00\"/>"
            + "</nomina12:Percepciones></nomina12:Nomina>"
            + "<tfd:TimbreFiscalDigital Version=\"1.1\" UUID=\"31111111-2222-3333-4444-555555555555\" FechaTimbrado=\"2024-03-15T10:05:00\" RfcProvCertif=\"SAT970701NN3\" SelloCFD=\"x\" NoCertificadoSAT=\"1\" SelloSAT=\"x\"/>"
            + "</cfdi:Complemento></cfdi:Comprobante>";

        [Fact]
        public void APayrollReceiptWithAPensionGivesOnePensionRow()
        {
            // the receipts' book of a 1.2 payroll, as the loader builds it for gRecibos from the 3.3 voucher
            string path = Path.Combine(folder, "nomina.xml");
            File.WriteAllText(path, Nomina33);
            var voucher = loader.LoadComprobanteNomina33to32(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(path));
            DataTable receipts = Assert.Single(loader.GetNomina12BookDataSet_List(path, voucher, "31111111-2222-3333-4444-555555555555"));
            Assert.Equal(new[] { "J", "P", "P" }, receipts.Rows.Cast<DataRow>().Select(r => r["TipoMovimiento"].ToString()).OrderBy(t => t));
            Assert.Equal(1000d, Convert.ToDouble(receipts.Select("TipoMovimiento = 'J'")[0]["JubTotalPagado"]));
        }

        [Fact]
        public void EachOtherPaymentOfAPayrollGetsOnlyItsOwnSubsidy()
        {
            // the 1.2 payroll as the SAT import reads it: the file's DataSet beside its 3.3 voucher
            string path = Path.Combine(folder, "otrospagos.xml");
            File.WriteAllText(path, Nomina33.Replace("</nomina12:Percepciones>", "</nomina12:Percepciones><nomina12:OtrosPagos>"
                + "<nomina12:OtroPago TipoOtroPago=\"002\" Clave=\"002\" Concepto=\"Subsidio\" Importe=\"50.00\"><nomina12:SubsidioAlEmpleo SubsidioCausado=\"120.00\"/></nomina12:OtroPago>"
                + "<nomina12:OtroPago TipoOtroPago=\"999\" Clave=\"999\" Concepto=\"Otro\" Importe=\"10.00\"/></nomina12:OtrosPagos>"));
            DataSet ds = new DataSet();
            ds.ReadXml(path);
            var payroll = loader.CreateNomina12Object3_3(ds, LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(path));
            Assert.Equal(120m, payroll.OtrosPagos[0].SubsidioAlEmpleo.SubsidioCausado);
            Assert.Null(payroll.OtrosPagos[1].SubsidioAlEmpleo);
        }

        [Fact]
        public void AnInvoiceWithALineWithoutTaxesLoadsAllItsLines()
        {
            DataSet data = Load("factura.xml", Cfdi33);

            Assert.Equal("OK", Assert.Single(data.Tables["gBitacora"].Rows.Cast<DataRow>())["Message"]);
            Assert.Equal("11111111-2222-3333-4444-555555555555", Assert.Single(data.Tables["gMaestra"].Rows.Cast<DataRow>())["UUID"]);
            Assert.Equal(new[] { "Tornillos", "Libro" }, data.Tables["gComprobanteDET"].Rows.Cast<DataRow>().Select(r => r["Descripcion"].ToString()));

            // an invoice with no tax block at all loads too
            string untaxed = Cfdi33.Replace("11111111-", "21111111-").Replace("Total=\"316.00\"", "Total=\"200.00\"");
            untaxed = untaxed.Remove(untaxed.IndexOf("<cfdi:Concepto "), untaxed.IndexOf("<cfdi:Concepto ", untaxed.IndexOf("</cfdi:Concepto>")) - untaxed.IndexOf("<cfdi:Concepto "));
            untaxed = untaxed.Remove(untaxed.IndexOf("<cfdi:Impuestos "), untaxed.IndexOf("<cfdi:Complemento>") - untaxed.IndexOf("<cfdi:Impuestos "));
            data = Load("sinimpuestos.xml", untaxed);
            Assert.Equal("OK", data.Tables["gBitacora"].Rows[1]["Message"]);
            Assert.Equal(0d, Convert.ToDouble(data.Tables["gMaestra"].Rows[1]["Iva"]));
        }
    }
}
