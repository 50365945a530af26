using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using AuditaNET.Classes;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>
    /// The installed program with what the installer adds after its books: the general configuration, the import's
    /// field equivalences (gFieldsImport from EquivalenciasGuardata.csv), the report procedures (the catalogues'
    /// SP_BulkInsertToTables among them) and the SAT payments books' added columns.
    /// </summary>
    public sealed class ImportJobProgram : InstalledProgram
    {
        public ImportJobProgram()
        {
            new SATProcessCore.BusinessLayer.CLS_GeneralConfig_BAL().Save(new SATProcessCore.EntityObjects.CLS_GeneralConfig_Info { OutputPath = "" });
            new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Importacion.CLS_FieldsImport_BAL().ImportarCSV();
            new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_Reports_BAL().VerifyDefaultProcedures();
            new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_ComplementosPagosSATBAL().AlterFieldsPagos();
        }
    }

    /// <summary>ANRI: the manual import of a folder's XML (AuditaNET.exe admin admin ANRI folder overwrite keep clients ... autostart).</summary>
    public class ImportJobTests : IClassFixture<ImportJobProgram>
    {
        private const string Uuid33 = "AAAAAAAA-3333-4333-8333-000000000033";
        internal const string Uuid40 = "BBBBBBBB-4444-4444-8444-000000000040";
        private const string Client = "CLI010101AAA";
        internal const string Supplier = "PRO010101BBB";
        private readonly ImportJobProgram program;

        public ImportJobTests(ImportJobProgram program)
        {
            this.program = program;
        }

        private static string Cfdi33()
        {
            return "<?xml version=\"1.0\" encoding=\"UTF-8\"?>" +
                "<cfdi:Comprobante xmlns:cfdi=\"http://www.sat.gob.mx/cfd/3\" xmlns:tfd=\"http://www.sat.gob.mx/TimbreFiscalDigital\" Version=\"3.3\" Serie=\"A\" Folio=\"33\" " +
                "Fecha=\"2024-01-10T09:00:00\" FormaPago=\"03\" NoCertificado=\"00001000000400000000\" SubTotal=\"100.00\" Moneda=\"MXN\" Total=\"116.00\" TipoDeComprobante=\"I\" " +
                "MetodoPago=\"PUE\" LugarExpedicion=\"01000\" Sello=\"c2VsbG8=\" Certificado=\"Y2VydA==\">" +
                "<cfdi:Emisor Rfc=\"" + InstalledProgram.Rfc + "\" Nombre=\"Demo\" RegimenFiscal=\"601\"/>" +
                "<cfdi:Receptor Rfc=\"" + Client + "\" Nombre=\"Cliente Uno\" UsoCFDI=\"G03\"/>" +
                "<cfdi:Conceptos><cfdi:Concepto ClaveProdServ=\"31161500\" NoIdentificacion=\"TOR-01\" Cantidad=\"1\" ClaveUnidad=\"H87\" Unidad=\"Pieza\" Descripcion=\"Tornillo\" ValorUnitario=\"100.00\" Importe=\"100.00\">" +
                "<cfdi:Impuestos><cfdi:Traslados><cfdi:Traslado Base=\"100.00\" Impuesto=\"002\" TipoFactor=\"Tasa\" TasaOCuota=\"0.160000\" Importe=\"16.00\"/></cfdi:Traslados></cfdi:Impuestos>" +
                "</cfdi:Concepto></cfdi:Conceptos>" +
                "<cfdi:Impuestos TotalImpuestosTrasladados=\"16.00\"><cfdi:Traslados><cfdi:Traslado Impuesto=\"002\" TipoFactor=\"Tasa\" TasaOCuota=\"0.160000\" Importe=\"16.00\"/></cfdi:Traslados></cfdi:Impuestos>" +
                "<cfdi:Complemento><tfd:TimbreFiscalDigital Version=\"1.1\" UUID=\"" + Uuid33 + "\" FechaTimbrado=\"2024-01-10T09:01:00\" RfcProvCertif=\"SAT970701NN3\" " +
                "SelloCFD=\"c2VsbG8=\" NoCertificadoSAT=\"00001000000500000000\" SelloSAT=\"c2F0\"/></cfdi:Complemento></cfdi:Comprobante>";
        }

        private static string Cfdi40()
        {
            return "<?xml version=\"1.0\" encoding=\"UTF-8\"?>" +
                "<cfdi:Comprobante xmlns:cfdi=\"http://www.sat.gob.mx/cfd/4\" xmlns:tfd=\"http://www.sat.gob.mx/TimbreFiscalDigital\" Version=\"4.0\" Serie=\"B\" Folio=\"40\" " +
                "Fecha=\"2024-01-11T10:00:00\" FormaPago=\"03\" NoCertificado=\"00001000000400000001\" SubTotal=\"200.00\" Moneda=\"MXN\" Total=\"232.00\" TipoDeComprobante=\"I\" " +
                "Exportacion=\"01\" MetodoPago=\"PUE\" LugarExpedicion=\"01000\" Sello=\"c2VsbG8=\" Certificado=\"Y2VydA==\">" +
                "<cfdi:Emisor Rfc=\"" + Supplier + "\" Nombre=\"Proveedor Uno\" RegimenFiscal=\"601\"/>" +
                "<cfdi:Receptor Rfc=\"" + InstalledProgram.Rfc + "\" Nombre=\"Demo\" DomicilioFiscalReceptor=\"01000\" RegimenFiscalReceptor=\"601\" UsoCFDI=\"G03\"/>" +
                "<cfdi:Conceptos><cfdi:Concepto ClaveProdServ=\"31161700\" NoIdentificacion=\"TUE-01\" Cantidad=\"2\" ClaveUnidad=\"H87\" Unidad=\"Pieza\" Descripcion=\"Tuerca\" ValorUnitario=\"100.00\" Importe=\"200.00\" ObjetoImp=\"02\">" +
                "<cfdi:Impuestos><cfdi:Traslados><cfdi:Traslado Base=\"200.00\" Impuesto=\"002\" TipoFactor=\"Tasa\" TasaOCuota=\"0.160000\" Importe=\"32.00\"/></cfdi:Traslados></cfdi:Impuestos>" +
                "</cfdi:Concepto></cfdi:Conceptos>" +
                "<cfdi:Impuestos TotalImpuestosTrasladados=\"32.00\"><cfdi:Traslados><cfdi:Traslado Base=\"200.00\" Impuesto=\"002\" TipoFactor=\"Tasa\" TasaOCuota=\"0.160000\" Importe=\"32.00\"/></cfdi:Traslados></cfdi:Impuestos>" +
                "<cfdi:Complemento><tfd:TimbreFiscalDigital Version=\"1.1\" UUID=\"" + Uuid40 + "\" FechaTimbrado=\"2024-01-11T10:01:00\" RfcProvCertif=\"SAT970701NN3\" " +
                "SelloCFD=\"c2VsbG8=\" NoCertificadoSAT=\"00001000000500000000\" SelloSAT=\"c2F0\"/></cfdi:Complemento></cfdi:Comprobante>";
        }

        /// <summary>Runs ANRI with its parameters as the program's command line gives them, closing any message it shows.</summary>
        internal List<string> RunANRI(params string[] parameters)
        {
            var shown = new List<string>();
            AuditaNETTests.Within(300, () =>
            {
                program.SignIn();
                var option = new CLS_MenuOptions("ANRI");
                option.ParameterList.AddRange(parameters);
                using (var ticker = new Timer { Interval = 300 })
                {
                    ticker.Tick += (s, e) =>
                    {
                        foreach (Form dialog in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
                        {
                            shown.Add(dialog.GetType().Name + ": " + string.Join(" | ", Texts(dialog)));
                            if (dialog is AuditaNET.Forms.SATProcess.xANC710010 && parameters.Last() == "1") continue;
                            dialog.DialogResult = DialogResult.Cancel;
                            dialog.Close();
                        }
                    };
                    ticker.Start();
                    option.PerformOption();
                }
            });
            return shown;
        }

        private static IEnumerable<string> Texts(Control parent)
        {
            foreach (Control child in parent.Controls)
            {
                if (!string.IsNullOrEmpty(child.Text)) yield return child.Text;
                foreach (string text in Texts(child)) yield return text;
            }
        }

        internal List<string> Column(string statement, params object[] values)
        {
            return program.Sql(statement, values).Rows.Cast<System.Data.DataRow>().Select(r => r[0].ToString()).ToList();
        }

        [Fact]
        public void ANRI_ImportsTheFoldersCfdi33And40IntoTheSatMasterAndTheReceiverIntoTheClients()
        {
            string folder = Path.Combine(program.Db.Folder, "xml");
            Directory.CreateDirectory(folder);
            File.WriteAllText(Path.Combine(folder, Uuid33 + ".xml"), Cfdi33());
            File.WriteAllText(Path.Combine(folder, Uuid40 + ".xml"), Cfdi40());

            // overwrite, keep the files, import clients, no suppliers, products or employees, start at once
            var shown = RunANRI(folder, "1", "1", "1", "0", "0", "0", "0", "0", "1");

            Assert.Equal(new[] { Uuid33, Uuid40 }, Column("SELECT UUIDSAT FROM gMaestraSAT ORDER BY UUIDSAT"));
            Assert.Equal(new[] { "Clientes", "Proveedores" }, Column("SELECT OrigenSAT FROM gMaestraSAT ORDER BY UUIDSAT"));
            Assert.Equal(new[] { Uuid33, Uuid40 }, Column("SELECT UUIDSAT FROM [{0}] ORDER BY UUIDSAT", program.Table("gComprobanteSATENC")));
            Assert.Equal(new[] { "Tornillo", "Tuerca" }, Column("SELECT DescripcionSAT FROM [{0}] ORDER BY DescripcionSAT", program.Table("gComprobanteSATENC", true)));
            Assert.Equal(new[] { Client }, Column("SELECT RFC FROM [{0}]", program.Table("eClient")));
            Assert.Empty(Column("SELECT RFC FROM [{0}]", program.Table("eSupplier")));
            Assert.Contains(shown, s => s.StartsWith("xANC710010: ") && s.Contains("Se Encontraron: 2 XML"));
        }

        [Fact]
        public void ANRI_AnswersAnEmptyFolderWithoutImporting()
        {
            string folder = Path.Combine(program.Db.Folder, "vacia");
            Directory.CreateDirectory(folder);

            var shown = RunANRI(folder, "1", "1", "1", "0", "0", "0", "0", "0", "0");

            Assert.Contains(shown, s => s.StartsWith("xANC710010: ") && s.Contains("No se encontraron archivos XML"));
        }
    }

    /// <summary>ANRI on a folder holding a payments CFDI, on a program of its own so that the SAT books of ImportJobTests' folders stay as they import them.</summary>
    public class PaymentImportJobTests : IClassFixture<ImportJobProgram>
    {
        private const string UuidPago = "CCCCCCCC-5555-4555-8555-000000000020";
        private readonly ImportJobProgram program;
        private readonly ImportJobTests import;

        public PaymentImportJobTests(ImportJobProgram program)
        {
            this.program = program;
            import = new ImportJobTests(program);
        }

        /// <summary>A CFDI 4.0 of type P whose Pagos 2.0 complement pays the 4.0 invoice in full.</summary>
        private static string CfdiPago()
        {
            return "<?xml version=\"1.0\" encoding=\"UTF-8\"?>" +
                "<cfdi:Comprobante xmlns:cfdi=\"http://www.sat.gob.mx/cfd/4\" xmlns:pago20=\"http://www.sat.gob.mx/Pagos20\" xmlns:tfd=\"http://www.sat.gob.mx/TimbreFiscalDigital\" Version=\"4.0\" Serie=\"P\" Folio=\"20\" " +
                "Fecha=\"2024-01-20T12:00:00\" NoCertificado=\"00001000000400000001\" SubTotal=\"0\" Moneda=\"XXX\" Total=\"0\" TipoDeComprobante=\"P\" " +
                "Exportacion=\"01\" LugarExpedicion=\"01000\" Sello=\"c2VsbG8=\" Certificado=\"Y2VydA==\">" +
                "<cfdi:Emisor Rfc=\"" + ImportJobTests.Supplier + "\" Nombre=\"Proveedor Uno\" RegimenFiscal=\"601\"/>" +
                "<cfdi:Receptor Rfc=\"" + InstalledProgram.Rfc + "\" Nombre=\"Demo\" DomicilioFiscalReceptor=\"01000\" RegimenFiscalReceptor=\"601\" UsoCFDI=\"CP01\"/>" +
                "<cfdi:Conceptos><cfdi:Concepto ClaveProdServ=\"84111506\" Cantidad=\"1\" ClaveUnidad=\"ACT\" Descripcion=\"Pago\" ValorUnitario=\"0\" Importe=\"0\" ObjetoImp=\"01\"/></cfdi:Conceptos>" +
                "<cfdi:Complemento><pago20:Pagos Version=\"2.0\"><pago20:Totales MontoTotalPagos=\"232.00\"/>" +
                "<pago20:Pago FechaPago=\"2024-01-20T12:00:00\" FormaDePagoP=\"03\" MonedaP=\"MXN\" TipoCambioP=\"1\" Monto=\"232.00\">" +
                "<pago20:DoctoRelacionado IdDocumento=\"" + ImportJobTests.Uuid40 + "\" Serie=\"B\" Folio=\"40\" MonedaDR=\"MXN\" EquivalenciaDR=\"1\" NumParcialidad=\"1\" " +
                "ImpSaldoAnt=\"232.00\" ImpPagado=\"232.00\" ImpSaldoInsoluto=\"0.00\" ObjetoImpDR=\"01\"/></pago20:Pago></pago20:Pagos>" +
                "<tfd:TimbreFiscalDigital Version=\"1.1\" UUID=\"" + UuidPago + "\" FechaTimbrado=\"2024-01-20T12:01:00\" RfcProvCertif=\"SAT970701NN3\" " +
                "SelloCFD=\"c2VsbG8=\" NoCertificadoSAT=\"00001000000500000000\" SelloSAT=\"c2F0\"/></cfdi:Complemento></cfdi:Comprobante>";
        }

        [Fact]
        public void ANRI_ImportsAPaymentCfdiIntoTheSatPaymentsBooks()
        {
            string folder = Path.Combine(program.Db.Folder, "pagos");
            Directory.CreateDirectory(folder);
            File.WriteAllText(Path.Combine(folder, UuidPago + ".xml"), CfdiPago());

            // overwrite, keep the files, no catalogues, start at once
            import.RunANRI(folder, "1", "1", "0", "0", "0", "0", "0", "0", "1");

            // the payment hangs from the payment CFDI's master row, the related document (the 4.0 invoice) from the payment
            string payment = string.Format("FROM gMaestraSAT M JOIN [{0}] P ON P.OperacionIdSAT = M.NUM_DOC", program.Table("ComplementosPagosPagoSAT"));
            Assert.Equal(new[] { "232.00" }, import.Column("SELECT P.MontoSAT " + payment + " WHERE M.UUIDSAT = '{0}'", UuidPago));
            Assert.Equal(new[] { ImportJobTests.Uuid40 }, import.Column("SELECT D.IdDocumentoSAT " + payment + " JOIN [{0}] D ON D.OperacionIdSAT = P.NUM_DOC WHERE M.UUIDSAT = '{1}'",
                program.Table("ComplementosPagosDoctoRelacionadoSAT"), UuidPago));
        }
    }
}
