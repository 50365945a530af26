using NorlaTix.Tests;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CatalogosCFDI;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace AuditaNETCore.Tests
{
    /// <summary>
    /// The jobs that run on the library's own scripts and catalogue, against the SQL Server stand-in: the SAT's
    /// catalogue of CFDI uses, EvveTra's expense report and the monthly reconciliation of metadata and CFDI.
    /// </summary>
    public class ReportDataTests : IClassFixture<ReportDataTests.Server>
    {
        public sealed class Server : IDisposable
        {
            public readonly SqlServerStandIn StandIn = new SqlServerStandIn();
            public void Dispose() { StandIn.Dispose(); }
        }

        private readonly string cs;

        public ReportDataTests(Server server)
        {
            cs = server.StandIn.ConnectionString("System");
            GLOBAL.CONFIG = new CLS_Config99("Lorvavex", Path.GetTempPath()) { SystemConnectionString = cs, PassConnectionString = server.StandIn.ConnectionString("Pass") };
            GLOBAL.gUsuario = LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetUsuaurioByLogin_("admin");
        }

        /// <summary>The books of one structure, as the installer creates them.</summary>
        private sealed class Books : CLS_AssemblyStructure
        {
            private readonly CLS_BookStructure structure;
            public Books(CLS_BookStructure structure) { this.structure = structure; }
            public override string GetAssemblyName() { return "AuditaNET"; }
            public override List<CLS_BookStructure> GetDefaultBookStruct() { return new List<CLS_BookStructure> { structure }; }
        }

        /// <summary>AuditaNET's master of the CFDI downloaded from the SAT, with the columns the reports read.</summary>
        private void MasterTable()
        {
            if (SqlHelper.TableExists("gMaestraSAT", cs)) return;
            SqlHelper.ExecuteNonQuery("CREATE TABLE gMaestraSAT (Num_Doc INT, UUIDSAT NVARCHAR(50), SerieSAT NVARCHAR(20), FolioSAT NVARCHAR(20), "
                + "RFCEmisorSAT NVARCHAR(13), RazonSocialEmisorSAT NVARCHAR(200), RFCReceptorSAT NVARCHAR(13), FechaFacturacionSAT DATETIME, "
                + "SubtotalSAT FLOAT, TotalSAT FLOAT, OrigenSAT NVARCHAR(50), CanceladoSAT BIT, TipoComprobanteSAT NVARCHAR(5), FHA_ALTA DATETIME)", cs);
        }

        private void Invoice(int id, string uuid, string emisor, string receptor, string fecha, string origen, int cancelado = 0)
        {
            SqlHelper.ExecuteNonQuery(string.Format("INSERT INTO gMaestraSAT (Num_Doc, UUIDSAT, RFCEmisorSAT, RazonSocialEmisorSAT, RFCReceptorSAT, FechaFacturacionSAT, SubtotalSAT, TotalSAT, OrigenSAT, CanceladoSAT) "
                + "VALUES ({0}, '{1}', '{2}', 'Emisor {0}', '{3}', '{4}', 100, 116, '{5}', {6})", id, uuid, emisor, receptor, fecha, origen, cancelado), cs);
        }

        [Fact]
        public void UsoCfdiCatalogue_IsImportedFromTheSatsWorkbook()
        {
            new Books(new CLS_CFDIUsoCfdiBAL().GetBookStructure("AuditaNET")).ExecuteAssemblyBookStructure();

            new CLS_CFDIUsoCfdiBAL().ImportFromExcel();
            // imported again, the book holds the catalogue once
            new CLS_CFDIUsoCfdiBAL().ImportFromExcel();

            DataTable uses = SqlHelper.ExecuteDatatable("SELECT Num_Doc, Clave, Fisica, Moral FROM UsoCFDISAT_ENC ORDER BY Num_Doc", cs);
            Assert.Equal(24, uses.Rows.Count);
            DataRow nomina = uses.Select("Clave = 'CN01'").Single();
            Assert.Equal("No", nomina["Moral"]);
            DataTable regimes = SqlHelper.ExecuteDatatable("SELECT ClaveRegimenFiscal FROM UsoCFDISAT_DET WHERE Num_Doc = " + nomina["Num_Doc"], cs);
            Assert.Equal(new[] { "605" }, regimes.Rows.Cast<DataRow>().Select(r => r[0].ToString()));
            Assert.Equal(11, Convert.ToInt32(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM UsoCFDISAT_DET D INNER JOIN UsoCFDISAT_ENC E ON E.Num_Doc = D.Num_Doc WHERE E.Clave = 'G03'", cs)));
        }

        [Fact]
        public void ProductKeysCatalogue_IsLoadedFromTheSatsWorkbook_ReplacingWhatTheBookHeld()
        {
            new Books(new CLS_CFDIClaveProdServBAL().GetBookStructure("AuditaNET")).ExecuteAssemblyBookStructure();

            InstallerTests.PutProductKeysWorkbook("01010101", "10101500", "10101501");
            new CLS_CFDIClaveProdServBAL().InsertDefaultRecords();
            InstallerTests.PutProductKeysWorkbook("10101500", "10101502");
            new CLS_CFDIClaveProdServBAL().InsertDefaultRecords();

            DataTable keys = SqlHelper.ExecuteDatatable("SELECT Clave, Descripcion FROM CFDIClaveProdServSAT ORDER BY Num_Doc", cs);
            Assert.Equal(new[] { "10101500", "10101502" }, keys.Rows.Cast<DataRow>().Select(r => r["Clave"].ToString()));
            Assert.Equal("Producto 10101502", keys.Rows[1]["Descripcion"]);
        }

        [Fact]
        public void ExpenseReport_JoinsTheTaxesOfAnInvoiceThatCarriesTwo()
        {
            MasterTable();
            Invoice(1, "A-1", "PRO010101AAA", "EMP010101AAA", "2024-03-05", "Proveedores");
            Invoice(2, "A-2", "PRO010101AAA", "EMP010101AAA", "2024-03-20", "Proveedores");
            Invoice(3, "A-3", "PRO010101AAA", "EMP010101AAA", "2024-03-21", "Proveedores", 1);
            Invoice(4, "A-4", "EMP010101AAA", "CLI010101AAA", "2024-03-22", "Clientes");
            SqlHelper.ExecuteNonQuery("INSERT INTO CONF_BLOQ ([Name], [HeaderTableName], [Status]) VALUES ('Aud_ImpuestosTraslados', 'ImpuestosTrasladosSAT', 0)", cs);
            SqlHelper.ExecuteNonQuery("CREATE TABLE ImpuestosTrasladosSAT (Num_Doc INT, IdComprobante INT, impuesto NVARCHAR(10), tasa FLOAT, importe FLOAT, Base FLOAT)", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO ImpuestosTrasladosSAT VALUES (1, 1, '002', 0.16, 8, 50), (2, 1, '002', 0.08, 4, 50), (3, 2, '002', 0.16, 16, 100)", cs);

            var report = new CLS_Reportes_EvveTra_BAL();
            report.VerifyStoreProcedureEgresos();
            DataSet result = report.GetReporteEgresos(new DateTime(2024, 3, 1), new DateTime(2024, 3, 31), "EMP010101AAA");

            DataTable invoices = result.Tables["ENC"];
            Assert.Equal(new[] { "A-1", "A-2" }, invoices.Rows.Cast<DataRow>().Select(r => r["UUID"].ToString()));
            DataRow joined = invoices.Rows[0];
            Assert.Equal("VARIOS", joined["Impuesto"]);
            Assert.Equal(12.0, Convert.ToDouble(joined["ImporteIVA"]));
            Assert.Equal(100.0, Convert.ToDouble(joined["BaseIva"]));
            Assert.Equal(2, joined.GetChildRows("Impuestos").Length);
            Assert.Empty(invoices.Rows[1].GetChildRows("Impuestos"));
        }

        [Fact]
        public void ProjectStatus_SummarisesTheCompanyAndItsDownloads()
        {
            MasterTable();
            new Books(new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL().GetCompanyInfoBookStructure("AuditaNET")).ExecuteAssemblyBookStructure();
            var company = new CLS_BookDataset(LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL.BookName);
            DataRow row = company.HeaderTable.NewRow();
            row["registeredCode"] = "EMP040404DDD";
            row["registeredName"] = "Empresa Demo";
            company.HeaderTable.Rows.Add(row);
            company.Update();
            SqlHelper.ExecuteNonQuery("INSERT INTO gMaestraSAT (Num_Doc, UUIDSAT, FechaFacturacionSAT, OrigenSAT, TipoComprobanteSAT, CanceladoSAT, FHA_ALTA) VALUES "
                + "(31, 'S-1', '2021-07-01', 'Clientes', 'I', 0, '2021-07-02'), (32, 'S-2', '2021-07-05', 'Clientes', 'I', 0, '2021-07-06'), (33, 'S-3', '2021-07-09', 'Clientes', 'I', 1, '2021-07-10')", cs);
            var status = new CLS_EstatusProyectos_BAL();

            DataRow summary = status.Resumen("System", "Estuder").Rows.Cast<DataRow>().Single();
            DataTable downloads = status.ResumenAud("System");

            Assert.Equal(new[] { "EMP040404DDD", "Empresa Demo", "SIN CONFIGURAR", "SIN FIEL", "MODULO SIN USO" },
                new[] { "RFC", "RAZONSOCIAL", "CORREO", "FIELVigencia", "GUARDATA" }.Select(c => summary[c].ToString()));
            Assert.Equal(new DateTime(2021, 7, 10), Convert.ToDateTime(summary["AUDITANET"]));
            DataRow july = downloads.Select("ANIO = 2021 AND MES = 7 AND Estatus = 'Vigente'").Single();
            Assert.Equal(2, Convert.ToInt32(july["CANTIDAD"]));
            Assert.Equal("Empresa Demo", july["Empresa"]);
        }

        [Fact]
        public void VoucherExport_WritesEveryBatchOfThePageIntoOneWorkbook()
        {
            SqlHelper.ExecuteNonQuery("CREATE TABLE ExportComprobantes (Id INT, Subtotal FLOAT, Descuento FLOAT, ImporteBase FLOAT, [Total Impuestos Trasladados] FLOAT, "
                + "[Total Impuestos Retenidos] FLOAT, [Estatus Sat] NVARCHAR(20), Cancelada BIT, [Versión] NVARCHAR(5), [Método De Pago] NVARCHAR(5), [Forma de Pago] NVARCHAR(5), "
                + "[Condiciones de Pago] NVARCHAR(20), IEPS FLOAT, IVA FLOAT, ISH FLOAT, XMLSAT NVARCHAR(MAX), FechaIniSAT NVARCHAR(20), FechaUltSAT NVARCHAR(20))", cs);
            for (int id = 1; id <= 3; id++)
                SqlHelper.ExecuteNonQuery(string.Format("INSERT INTO ExportComprobantes (Id, Subtotal, Descuento, Cancelada, [Versión], XMLSAT) "
                    + "VALUES ({0}, 100, 0, 0, '4.0', '<cfdi:Comprobante Version=\"4.0\" FormaPago=\"01\" MetodoPago=\"PUE\" />')", id), cs);
            var taxes = new DataTable();
            taxes.Columns.Add("ID", typeof(int));
            taxes.Columns.Add("IMPORTE", typeof(double));
            taxes.Columns.Add("IMPUESTO", typeof(string));
            taxes.Columns.Add("IMP", typeof(string));
            taxes.Rows.Add(3, 8.0, "IEPS", "IEPS 8%");
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".xlsx");

            // two rows a sheet batch: the third row goes into a second batch of the same workbook
            new DataXml_BAL { RowsPerSheet = 2 }.GetData(cs, "SELECT * FROM ExportComprobantes ORDER BY Id", true, taxes, file);

            using (var book = DocumentFormat.OpenXml.Packaging.SpreadsheetDocument.Open(file, false))
            {
                var rows = book.WorkbookPart.WorksheetParts.Single().Worksheet.Descendants<DocumentFormat.OpenXml.Spreadsheet.Row>()
                    .Select(r => r.Elements<DocumentFormat.OpenXml.Spreadsheet.Cell>().Select(c => c.CellValue.Text).ToList()).ToList();
                Assert.Equal(4, rows.Count);
                int ieps = rows[0].IndexOf("IEPS 8%");
                Assert.Equal(new[] { "1", "2", "3" }, rows.Skip(1).Select(r => r[0]));
                Assert.Equal(8.0, double.Parse(rows[3][ieps], System.Globalization.CultureInfo.InvariantCulture));
            }
            File.Delete(file);
        }

        [Fact]
        public void VoucherExport_FillsEachTaxColumnOfAnInvoiceWithSeveralTaxes()
        {
            SqlHelper.ExecuteNonQuery("CREATE TABLE ExportVariosImpuestos (Id INT, Subtotal FLOAT, Descuento FLOAT, ImporteBase FLOAT, [Total Impuestos Trasladados] FLOAT, "
                + "[Total Impuestos Retenidos] FLOAT, [Estatus Sat] NVARCHAR(20), Cancelada BIT, [Versión] NVARCHAR(5), [Método De Pago] NVARCHAR(5), [Forma de Pago] NVARCHAR(5), "
                + "[Condiciones de Pago] NVARCHAR(20), IEPS FLOAT, IVA FLOAT, ISH FLOAT, XMLSAT NVARCHAR(MAX), FechaIniSAT NVARCHAR(20), FechaUltSAT NVARCHAR(20))", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO ExportVariosImpuestos (Id, Subtotal, Descuento, Cancelada, [Versión], XMLSAT) "
                + "VALUES (1, 100, 0, 0, '4.0', '<cfdi:Comprobante Version=\"4.0\" FormaPago=\"01\" MetodoPago=\"PUE\" />')", cs);
            var taxes = new DataTable();
            taxes.Columns.Add("ID", typeof(int));
            taxes.Columns.Add("IMPORTE", typeof(double));
            taxes.Columns.Add("IMPUESTO", typeof(string));
            taxes.Columns.Add("IMP", typeof(string));
            taxes.Rows.Add(1, 8.0, "IEPS", "IEPS 8%");
            taxes.Rows.Add(1, 16.0, "IVA", "IVA 16%");
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".xlsx");

            // one invoice with IEPS 8 and IVA 16: both tax columns carry their amount
            new DataXml_BAL().GetData(cs, "SELECT * FROM ExportVariosImpuestos", true, taxes, file);

            using (var book = DocumentFormat.OpenXml.Packaging.SpreadsheetDocument.Open(file, false))
            {
                var rows = book.WorkbookPart.WorksheetParts.Single().Worksheet.Descendants<DocumentFormat.OpenXml.Spreadsheet.Row>()
                    .Select(r => r.Elements<DocumentFormat.OpenXml.Spreadsheet.Cell>().Select(c => c.CellValue.Text).ToList()).ToList();
                Assert.Equal(8.0, double.Parse(rows[1][rows[0].IndexOf("IEPS 8%")], System.Globalization.CultureInfo.InvariantCulture));
                Assert.Equal(16.0, double.Parse(rows[1][rows[0].IndexOf("IVA 16%")], System.Globalization.CultureInfo.InvariantCulture));
            }
            File.Delete(file);
        }

        [Fact]
        public void MonthlyReconciliation_CountsEachSourceByMonthAndDirection()
        {
            MasterTable();
            Invoice(11, "C-1", "EMP020202BBB", "CLI010101AAA", "2023-02-10", "Clientes");
            Invoice(12, "C-2", "PRO010101AAA", "EMP020202BBB", "2023-02-11", "Proveedores");
            Invoice(13, "C-3", "PRO010101AAA", "EMP020202BBB", "2023-02-12", "Proveedores");
            foreach (string book in new[] { "SAT_CFDI_Diario", "gMetadatosSAT", "gPHPMetadatosSAT" })
                SqlHelper.ExecuteNonQuery(string.Format("INSERT INTO CONF_BLOQ ([Name], [HeaderTableName], [Status]) VALUES ('{0}', '{0}T', 0)", book), cs);
            SqlHelper.ExecuteNonQuery("CREATE TABLE SAT_CFDI_DiarioT (Num_Doc INT, Fecha DATETIME, TipoComprobante INT, Cantidad INT)", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO SAT_CFDI_DiarioT VALUES (1, '2023-02-10', 1, 1), (2, '2023-02-11', 2, 2), (3, '2023-02-12', 2, 1)", cs);
            foreach (string table in new[] { "gMetadatosSATT", "gPHPMetadatosSATT" })
                SqlHelper.ExecuteNonQuery(string.Format("CREATE TABLE {0} (Num_Doc INT, UUID NVARCHAR(50), RFCEmisor NVARCHAR(13), RfcReceptor NVARCHAR(13), FechaEmision DATETIME)", table), cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO gMetadatosSATT VALUES (1, 'C-2', 'PRO010101AAA', 'EMP020202BBB', '2023-02-11'), (2, 'C-3', 'PRO010101AAA', 'EMP020202BBB', '2023-02-12')", cs);
            var metadata = new CLS_dbMetadatos_DAL();
            metadata.CreateTable();
            SqlHelper.ExecuteNonQuery("INSERT INTO dbMetaDatos (UUID, RFCEmisor, RfcReceptor, FechaEmision) VALUES ('C-1', 'EMP020202BBB', 'CLI010101AAA', '2023-02-10')", cs);

            DataTable result = metadata.GetCuadresResult(new DateTime(2023, 1, 1), new DateTime(2023, 12, 31), "EMP020202BBB");

            Assert.Equal(24, result.Rows.Count);
            DataRow issued = result.Select("Mes = 'Febrero' AND TIPO = 'EMITIDOS'").Single();
            DataRow received = result.Select("Mes = 'Febrero' AND TIPO = 'RECIBIDOS'").Single();
            Assert.Equal(new[] { 1, 1, 0, 0, 1 }, new[] { "CANTIDAD_METADATOS", "Cantidad_DetMetadatos", "Cantidad_gMetadatosSAT", "Cantidad_gPHPMetadatosSAT", "CANTIDAD_SAT" }.Select(c => Convert.ToInt32(issued[c])));
            Assert.Equal(new[] { 3, 0, 2, 0, 2 }, new[] { "CANTIDAD_METADATOS", "Cantidad_DetMetadatos", "Cantidad_gMetadatosSAT", "Cantidad_gPHPMetadatosSAT", "CANTIDAD_SAT" }.Select(c => Convert.ToInt32(received[c])));
            Assert.Equal(DBNull.Value, result.Select("Mes = 'Marzo' AND TIPO = 'EMITIDOS'").Single()["CANTIDAD_METADATOS"]);
        }
    }
}
