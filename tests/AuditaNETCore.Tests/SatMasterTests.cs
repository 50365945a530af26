using NorlaTix.Tests;
using System;
using System.Data;
using System.IO;
using System.Linq;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using Xunit;

namespace AuditaNETCore.Tests
{
    /// <summary>
    /// The master of the CFDI downloaded from the SAT (book gMaestraSAT) read through its data class on the SQL Server
    /// stand-in: the records of a date range, and the vouchers' report procedure that the installer writes.
    /// </summary>
    public class SatMasterTests : IDisposable
    {
        private readonly SqlServerStandIn standIn = new SqlServerStandIn();
        private readonly string cs;

        public SatMasterTests()
        {
            cs = standIn.ConnectionString("System");
            var config = new CLS_Config99("Lorvavex", Path.GetTempPath());
            config.SystemConnectionString = cs;
            GLOBAL.CONFIG = config;
            // the SAT master's header table with the columns the jobs read, and the voucher book's tables in the catalogue
            SqlHelper.ExecuteNonQuery("CREATE TABLE gMaestraSAT (Num_Doc INT, UUIDSAT NVARCHAR(50), SerieSAT NVARCHAR(20), FolioSAT NVARCHAR(20), " +
                "FechaFacturacionSAT DATETIME, FechaTimbradoSAT DATETIME, OrigenSAT NVARCHAR(50), TipoComprobanteSAT NVARCHAR(5), RFCEmisorSAT NVARCHAR(20), " +
                "RazonSocialEmisorSAT NVARCHAR(100), RFCReceptorSAT NVARCHAR(20), RazonSocialReceptorSAT NVARCHAR(100), SubtotalSAT FLOAT, IvaSAT FLOAT, " +
                "TotalSAT FLOAT, CanceladoSAT BIT)", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO gMaestraSAT VALUES (1, 'U-1', 'A', '1', '2024-01-10', '2024-01-10 09:00', 'Proveedores', 'I', 'AAA010101AAA', 'Uno', 'XAXX010101000', 'Yo', 100, 16, 116, 0)", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO gMaestraSAT VALUES (2, 'U-2', 'A', '2', '2024-01-31', '2024-01-31 23:00', 'Proveedores', 'I', 'BBB010101BBB', 'Dos', 'XAXX010101000', 'Yo', 50, 8, 58, 1)", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO gMaestraSAT VALUES (3, 'U-3', 'A', '3', '2024-02-01', '2024-02-01 08:00', 'Clientes', 'I', 'XAXX010101000', 'Yo', 'CCC010101CCC', 'Tres', 10, 1.6, 11.6, 0)", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO CONF_BLOQ (Name, Status, HeaderTableName, DetailTableName) VALUES ('gComprobanteSATENC', 0, 'SatEnc', 'SatDet')", cs);
            SqlHelper.ExecuteNonQuery("CREATE TABLE SatEnc (Num_Doc INT, IdgMaestraSAT INT)", cs);
            SqlHelper.ExecuteNonQuery("CREATE TABLE SatDet (Num_Doc INT, DescripcionSAT NVARCHAR(100), ImporteSAT FLOAT)", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO SatEnc VALUES (10, 1); INSERT INTO SatEnc VALUES (30, 3)", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO SatDet VALUES (10, 'Tornillos', 60); INSERT INTO SatDet VALUES (10, 'Tuercas', 40); INSERT INTO SatDet VALUES (30, 'Servicio', 10)", cs);
        }

        public void Dispose()
        {
            GLOBAL.CONFIG = null;
            standIn.Dispose();
        }

        [Fact]
        public void TheRecordsOfADateRangeLeaveTheCancelledOutUnlessAsked()
        {
            var dal = new CLS_gMaestraSAT_DAL { ConnectionString = cs };
            DataTable live = dal.GetRangofechas("2024-01-01", "2024-01-31", false, "'Proveedores'");
            Assert.Equal(new[] { "U-1" }, Uuids(live));
            DataTable all = dal.GetRangofechas("2024-01-01", "2024-01-31", true, "'Proveedores'");
            Assert.Equal(new[] { "U-1", "U-2" }, Uuids(all));
            Assert.Equal(new[] { "U-1", "U-2", "U-3" }, Uuids(dal.GetRangofechas("2024-01-01", "2024-02-01", true, "")));
        }

        [Fact]
        public void TheVouchersReportGivesTheHeadersAndTheirLines()
        {
            var dal = new CLS_gMaestraSAT_DAL { ConnectionString = cs };
            dal.VerifyStoredProcedureComprobantesSAT();
            dal.VerifyStoredProcedureComprobantesSAT(); // written again over the existing procedures
            DataSet report = dal.ObtenerComprobantesSAT(new DateTime(2024, 1, 1), new DateTime(2024, 1, 31), "Proveedores", "Timbrado", "", "");
            Assert.Equal(new[] { "U-1", "U-2" }, Uuids(report.Tables[0]));
            Assert.Equal(2, report.Tables[0].Rows[0].GetChildRows("Conceptos").Length);
            Assert.Equal(new[] { "U-1" }, Uuids(dal.ObtenerComprobantesSAT(new DateTime(2024, 1, 1), new DateTime(2024, 2, 28), "", "Timbrado", "", "AAA010101AAA").Tables[0]));
        }

        [Fact]
        public void ThePaymentsReportGivesThePaymentsAndTheInvoicesTheySettle()
        {
            SqlHelper.ExecuteNonQuery("INSERT INTO gMaestraSAT VALUES (4, 'P-4', 'P', '4', '2024-01-20', '2024-01-20 10:00', 'Proveedores', 'P', 'AAA010101AAA', 'Uno', 'XAXX010101000', 'Yo', 0, 0, 0, 0)", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO CONF_BLOQ (Name, Status, HeaderTableName) VALUES ('ComplementosPagosPagoSAT', 0, 'SatPago')", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO CONF_BLOQ (Name, Status, HeaderTableName) VALUES ('ComplementosPagosDoctoRelacionadoSAT', 0, 'SatDocto')", cs);
            SqlHelper.ExecuteNonQuery("CREATE TABLE SatPago (Num_Doc INT, OperacionIdSAT INT, MontoSAT FLOAT)", cs);
            SqlHelper.ExecuteNonQuery("CREATE TABLE SatDocto (Num_Doc INT, OperacionIdSAT INT, IdDocumentoSAT NVARCHAR(50), ImpPagadoSAT FLOAT)", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO SatPago VALUES (40, 4, 116); INSERT INTO SatDocto VALUES (41, 40, 'U-1', 116)", cs);
            var dal = new CLS_gMaestraSAT_DAL { ConnectionString = cs };
            dal.VerifyStoredProcedureComprobantesSAT();
            DataSet report = dal.ObtenerComplementosPagoSAT(new DateTime(2024, 1, 1), new DateTime(2024, 1, 31), "Proveedores", "Timbrado", "", "");
            Assert.Equal(new[] { "P-4" }, Uuids(report.Tables[0]));
            DataRow[] settled = report.Tables[0].Rows[0].GetChildRows("Impuestos");
            Assert.Equal("U-1", Assert.Single(settled)["IdDocumentoSAT"]);
            Assert.Single(dal.ObtenerComplementosPagoSAT(new DateTime(2024, 2, 1), new DateTime(2024, 2, 28), "", "Timbrado", "", "").Tables);
        }

        [Fact]
        public void TheDayByDayExportSumsAVouchersWithholdingsOnce()
        {
            // a supplier's voucher of 5 March 2024 with ISR and IVA withheld and two transfer taxes, as the SAT import stores them
            SqlHelper.ExecuteNonQuery("INSERT INTO CONF_BLOQ (Name, Status, HeaderTableName) VALUES ('gMaestraSAT', 0, 'SatDia')", cs);
            SqlHelper.ExecuteNonQuery("CREATE TABLE SatDia (NUM_DOC INT, AgrupacionIdSAT INT, AnioSAT INT, CanceladoSAT BIT, CanceladoContabilizadoSAT BIT, ClaveNominaSAT NVARCHAR(50), " +
                "FechaFacturacionSAT DATETIME, FechaGeneracionPolizaSAT DATETIME, FechaPagoSAT NVARCHAR(30), FechaTimbradoSAT DATETIME, FolioSAT NVARCHAR(20), IdPDFSAT INT, " +
                "InformacionSAT NVARCHAR(50), IsValidSAT BIT, IvaSAT FLOAT, MesSAT NVARCHAR(20), MonedaSAT NVARCHAR(5), OrigenSAT NVARCHAR(50), PeriodicidadPagoSAT NVARCHAR(20), " +
                "PolizaGeneradaSAT BIT, RazonSocialEmisorSAT NVARCHAR(100), RazonSocialReceptorSAT NVARCHAR(100), RFCEmisorSAT NVARCHAR(20), RFCReceptorSAT NVARCHAR(20), " +
                "SerieSAT NVARCHAR(20), SubtotalSAT FLOAT, TipoComprobanteSAT NVARCHAR(5), TipoCambioSAT FLOAT, TipoNominaSAT NVARCHAR(5), TotalSAT FLOAT, uuidSAT NVARCHAR(50), " +
                "AcuseCanceladoSAT NVARCHAR(50), DescuentoSAT FLOAT, ISHPorcentajeSAT FLOAT, ISHImporteSAT FLOAT, VersionSAT NVARCHAR(5), FormaDePagoSAT NVARCHAR(5), " +
                "MetodoDePagoSAT NVARCHAR(5), MontoPagoSAT FLOAT, SucursalSAT NVARCHAR(20))", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO SatDia (NUM_DOC, AnioSAT, CanceladoSAT, FechaFacturacionSAT, FolioSAT, IvaSAT, MesSAT, OrigenSAT, RFCEmisorSAT, RFCReceptorSAT, SerieSAT, " +
                "SubtotalSAT, TipoComprobanteSAT, TotalSAT, uuidSAT) VALUES (5, 2024, 0, '2024-03-05 10:00', '5', 24, 'Marzo', 'Proveedores', 'AAA010101AAA', 'XAXX010101000', 'A', 150, 'I', 153.33, 'U-5')", cs);
            SqlHelper.ExecuteNonQuery("CREATE TABLE Aud_ImpuestosRetenciones (IdComprobante INT, impuesto NVARCHAR(10), importe FLOAT)", cs);
            SqlHelper.ExecuteNonQuery("CREATE TABLE Aud_ImpuestosTraslados (IdComprobante INT, impuesto NVARCHAR(10), importe FLOAT)", cs);
            SqlHelper.ExecuteNonQuery("CREATE TABLE Aud_UserSerie (num_doc INT, Serie NVARCHAR(20), AsignadoAUsuario NVARCHAR(20))", cs);
            SqlHelper.ExecuteNonQuery("CREATE TABLE Aud_UserSucursal (num_doc INT, Sucursal NVARCHAR(20), AsignadoAUsuario NVARCHAR(20))", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO Aud_ImpuestosRetenciones VALUES (5, 'ISR', 10); INSERT INTO Aud_ImpuestosRetenciones VALUES (5, 'IVA', 10.67)", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO Aud_ImpuestosTraslados VALUES (5, 'IVA', 16); INSERT INTO Aud_ImpuestosTraslados VALUES (5, 'IEPS', 8)", cs);
            GLOBAL.gUsuario = new LORVAVEX.EVRERA.Classes.CLS_USUARIO { Login = "admin", Iniciales = "ADM" };
            try
            {
                var dal = new CLS_gMaestraSAT_DAL { ConnectionString = cs };
                DataTable day = dal.GetEntityObjectsbyMesAñoExportExcelDaybyDay("Marzo", 2024, false, new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_gMaestraSATFieldNames(),
                    "Proveedores", new DateTime(2024, 3, 5), "%", "", "");
                DataRow voucher = Assert.Single(day.Rows.Cast<DataRow>());
                Assert.Equal(10d, Convert.ToDouble(voucher["ISR RETENIDO"]));
                Assert.Equal(10.67d, Convert.ToDouble(voucher["IVA RETENIDO"]), 2);
            }
            finally
            {
                GLOBAL.gUsuario = null;
            }
        }

        [Fact]
        public void TheCancelledVouchersOfAnImportAreMarkedInTheBooksMasterTable()
        {
            SqlHelper.ExecuteNonQuery("INSERT INTO CONF_BLOQ (Name, Status, HeaderTableName) VALUES ('gMaestraSAT', 0, 'SatCanc')", cs);
            SqlHelper.ExecuteNonQuery("CREATE TABLE SatCanc (NUM_DOC INT, UUIDSAT NVARCHAR(50), CanceladoSAT BIT, InformacionSAT NVARCHAR(50), " +
                "FechaCambioEstatusSAT DATETIME, FechaCancelacionSAT DATETIME)", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO SatCanc VALUES (7, 'U-7', 0, '', NULL, NULL)", cs);
            var dal = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess.CLS_SATProcess_DAL { ConnectionString = cs };
            dal.UpdatagMaestraCancelado(1, new System.Collections.Generic.List<string[]> { new[] { "U-7", "" } });
            DataRow voucher = Assert.Single(SqlHelper.ExecuteDatatable("SELECT CanceladoSAT, InformacionSAT FROM SatCanc", cs).Rows.Cast<DataRow>());
            Assert.True(Convert.ToBoolean(voucher["CanceladoSAT"]));
            Assert.Equal("Cancelado", voucher["InformacionSAT"]);
        }

        [Fact]
        public void APayrollReceiptSavedAgainKeepsTheApostrophesOfItsNamesAndXml()
        {
            // the master and the voucher header of a payroll receipt imported before, which the save updates
            const string master = "FechaTimbradoSAT FolioSAT OrigenSAT IdPDFSAT RazonSocialEmisorSAT RazonSocialReceptorSAT RFCEmisorSAT RFCReceptorSAT SerieSAT " +
                "SubtotalSAT TotalSAT TipoComprobanteSAT AgrupacionIdSAT AnioSAT MesSAT CanceladoSAT MonedaSAT TipoCambioSAT InformacionSAT IsValidSAT ClaveNominaSAT " +
                "TipoNominaSAT PeriodicidadPagoSAT FechaPagoSAT FechaFacturacionSAT CanceladoContabilizadoSAT AcuseCanceladoSAT IvaSAT uuidSAT DescuentoSAT ISHPorcentajeSAT " +
                "ISHImporteSAT VersionSAT FormaDePagoSAT MetodoDePagoSAT LugarExpedicionSAT XMLSAT FHA_CAMBIO ULTIMOUSR";
            const string header = "CVE_ENC CVE_BLOQ FHA_CAMBIO ULTIMOUSR CantidadConLetraSAT CondicionesDePagoSAT DescuentoSAT EmisorCalleSAT EmisorCodigoPostalSAT " +
                "EmisorColoniaSAT EmisorEstadoSAT EmisorMunicipioSAT EmisorNoExteriorSAT EmisorPaisSAT EmisorRazonSocialSAT EmisorRFCSAT FechaTimbradoSAT FolioSAT " +
                "FormaDePagoSAT IdgMaestraSAT IvaSAT SATNoCertificadoSAT ReceptorCalleSAT ReceptorCodigoPostalSAT ReceptorColoniaSAT ReceptorEstadoSAT ReceptorMunicipioSAT " +
                "ReceptorNoExteriorSAT ReceptorPaisSAT ReceptorRazonSocialSAT ReceptorRFCSAT SelloCFDSAT SATSelloSAT SerieSAT SubtotalSAT TotalSAT ConfirmacionSAT " +
                "TipoRelacionSAT CfdiRelacionadoUUIDSAT ReceptorResidenciafiscalSAT ReceptorNumRegIdTribSAT ReceptorUsoCFDISAT UUIDSAT";
            Func<string, string> columns = names => string.Join(", ", names.Split(' ').Select(c => c + " NVARCHAR(4000)"));
            SqlHelper.ExecuteNonQuery("DROP TABLE gMaestraSAT", cs);
            SqlHelper.ExecuteNonQuery("CREATE TABLE gMaestraSAT (NUM_DOC INT, " + columns(master) + ")", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO gMaestraSAT (NUM_DOC, OrigenSAT, TipoComprobanteSAT, uuidSAT) VALUES (9, 'Nomina', 'N', 'N-1')", cs);
            SqlHelper.ExecuteNonQuery("CREATE TABLE NomEnc (Num_Doc INT, " + columns(header) + ")", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO NomEnc (Num_Doc, UUIDSAT) VALUES (20, 'N-1')", cs);
            SqlHelper.ExecuteNonQuery("CREATE TABLE NomDet (Num_Doc INT); CREATE TABLE NomTras (IdComprobante INT); CREATE TABLE NomRet (IdComprobante INT)", cs);
            GLOBAL.gUsuario = new LORVAVEX.EVRERA.Classes.CLS_USUARIO { Login = "admin", Iniciales = "ADM" };
            try
            {
                var receipt = new LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo
                {
                    Origen = "Nomina", TipoComprobante = "N", uuid = "N-1", RazonSocialEmisor = "Ferretería O'Brien", RazonSocialReceptor = "José D'Angelo",
                    XML = "<Comprobante Version='3.3' Serie='N' />"
                };
                var dal = new CLS_gMaestraSAT_DAL { ConnectionString = cs };
                string error = dal.Save5(receipt, new LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo { UUID = "N-1" },
                    new System.Collections.Generic.List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_ImpuestosTrasladosInfo>(),
                    new System.Collections.Generic.List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_ImpuestosRetencionesInfo>(),
                    "NomTras", "NomRet", "NomEnc", "NomDet", new System.Collections.Generic.List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> { new CFDLib.Entities.Complementos.Nomina12.NominaEntity() },
                    "", null, "1.2");
                Assert.Equal("", error);
                DataRow stored = Assert.Single(SqlHelper.ExecuteDatatable("SELECT RazonSocialEmisorSAT, RazonSocialReceptorSAT, XMLSAT FROM gMaestraSAT", cs).Rows.Cast<DataRow>());
                Assert.Equal("Ferretería O'Brien", stored["RazonSocialEmisorSAT"]);
                Assert.Equal("José D'Angelo", stored["RazonSocialReceptorSAT"]);
                Assert.Equal("<Comprobante Version='3.3' Serie='N' />", stored["XMLSAT"]);
            }
            finally
            {
                GLOBAL.gUsuario = null;
            }
        }

        private static string[] Uuids(DataTable table)
        {
            var result = new string[table.Rows.Count];
            for (int i = 0; i < result.Length; i++) result[i] = table.Rows[i]["UUIDSAT"].ToString();
            Array.Sort(result);
            return result;
        }
    }
}
