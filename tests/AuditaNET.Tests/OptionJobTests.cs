using NorlaTix.Tests;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using AuditaNET.Classes;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>
    /// The program's configuration and databases with AuditaNET's books made as its installer makes them (ChkAuditaNET's
    /// book pass through CLS_Book, and the payments' extra fields), the company's data, and the administrator signed in.
    /// </summary>
    public class InstalledProgram : IDisposable
    {
        public const string Rfc = "XAXX010101000";
        public ProgramDatabase Db { get; } = new ProgramDatabase();
        public string Cs { get { return Db.Server.ConnectionString("System"); } }

        public InstalledProgram()
        {
            SignIn();
            foreach (var book in new ChkAuditaNET().GetDefaultBookStruct())
            {
                bool made = false;
                if (book != null) new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book().VerifyBookStruct(book, ref made);
            }
            new CLS_ComplementosPagosSATBAL().CheckFieldsDoctoRelacionadoSAT();
            Sql("INSERT INTO [{0}] (Num_Doc, CVE_ENC, registeredCode, registeredName) VALUES (1, 1, '" + Rfc + "', 'Demo')", Table("eFact_CompanyInfo"));
        }

        public void SignIn()
        {
            LORVAVEX.EVRERA.GLOBAL.CONFIG = null;
            Assert.Equal(string.Empty, new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes.CLS_Execute().Login(new[] { "admin", "admin", "ANDA" }, Db.Folder));
        }

        public string Table(string book, bool detail = false)
        {
            var books = new CLS_MAESTRA { ConnectionString = Cs };
            return detail ? books.GetDetailTableName(book) : books.GetHeaderTableName(book);
        }

        public System.Data.DataTable Sql(string statement, params object[] values)
        {
            return SqlHelper.ExecuteDatatable(string.Format(statement, values), Cs);
        }

        public void Dispose()
        {
            Db.Dispose();
        }
    }

    /// <summary>
    /// AuditaNET's options as a user runs them (AuditaNET.exe admin admin OPTION ...): the automatic product keys
    /// (ANBH), the metadata against the downloaded CFDI (ANDJ/ANRK's window) and the ERP payments (ANRD).
    /// </summary>
    public class OptionJobTests : IClassFixture<InstalledProgram>
    {
        private readonly InstalledProgram program;

        public OptionJobTests(InstalledProgram program)
        {
            this.program = program;
        }

        /// <summary>Runs the job on the jobs' STA thread (AuditaNETTests.Within), answering Yes to its question and closing its messages.</summary>
        private static void Within(int seconds, Action job)
        {
            AuditaNETTests.Within(seconds, () =>
            {
                var ticker = new Timer { Interval = 200 };
                ticker.Tick += (s, e) =>
                {
                    foreach (Form dialog in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
                    {
                        dialog.DialogResult = dialog.Text == "Confirmar" ? DialogResult.Yes : DialogResult.OK;
                        dialog.Close();
                    }
                };
                ticker.Start();
                try { job(); } finally { ticker.Stop(); }
            });
        }

        [Fact]
        public void ANBH_GivesTheConceptsWithoutKeyAnAutomaticKeyAndAProduct()
        {
            // a SAT voucher with three concepts, two of them without a product key
            string concepts = program.Table("gComprobanteSATENC", true);
            program.Sql("INSERT INTO [{0}] (CVE_BLOQ, CVE_ENC, Num_Doc, NoIdentificacionSAT, DescripcionSAT) VALUES (1, 1, 1, 'TOR-01', 'Tornillo')", concepts);
            program.Sql("INSERT INTO [{0}] (CVE_BLOQ, CVE_ENC, Num_Doc, NoIdentificacionSAT, DescripcionSAT) VALUES (1, 1, 2, '', 'Tuerca')", concepts);
            program.Sql("INSERT INTO [{0}] (CVE_BLOQ, CVE_ENC, Num_Doc, DescripcionSAT) VALUES (1, 1, 3, 'Rondana')", concepts);

            Within(120, () =>
            {
                program.SignIn();
                new CLS_MenuOptions("ANBH").PerformOption();
            });

            var keys = program.Sql("SELECT NoIdentificacionSAT FROM [{0}] ORDER BY Num_Doc", concepts).Rows.Cast<System.Data.DataRow>().Select(r => r[0].ToString());
            Assert.Equal(new[] { "TOR-01", "AUT000001", "AUT000002" }, keys);
            var products = program.Sql("SELECT Clave, Descripcion FROM [{0}] ORDER BY Clave", program.Table("eProduct")).Rows.Cast<System.Data.DataRow>().Select(r => r[0] + " " + r[1]);
            Assert.Equal(new[] { "AUT000001 Tuerca", "AUT000002 Rondana" }, products);
        }

        [Fact]
        public void ANDJ_WindowShowsTheMetadataBesideTheDownloadedCfdiOfItsCallersDates()
        {
            // the SAT's metadata: on the 10th one issued and one received, on the 11th one received; downloaded: the 10th's issued one
            string metadata = program.Table("gMetadatosSAT");
            program.Sql("INSERT INTO [{0}] (Num_Doc, UUID, FechaEmision, RFCEmisor, RfcReceptor) VALUES (1, '11111111-1111-1111-1111-111111111111', '2024-01-10 09:00', '{1}', 'AAA010101AAA')", metadata, InstalledProgram.Rfc);
            program.Sql("INSERT INTO [{0}] (Num_Doc, UUID, FechaEmision, RFCEmisor, RfcReceptor) VALUES (2, '22222222-2222-2222-2222-222222222222', '2024-01-10 10:00', 'BBB010101BBB', '{1}')", metadata, InstalledProgram.Rfc);
            program.Sql("INSERT INTO [{0}] (Num_Doc, UUID, FechaEmision, RFCEmisor, RfcReceptor) VALUES (3, '33333333-3333-3333-3333-333333333333', '2024-01-11 11:00', 'CCC010101CCC', '{1}')", metadata, InstalledProgram.Rfc);
            program.Sql("INSERT INTO [{0}] (Num_Doc, UUIDSAT, FechaFacturacionSAT, RFCEmisorSAT, RFCReceptorSAT) VALUES (1, '11111111-1111-1111-1111-111111111111', '2024-01-10 09:00', '{1}', 'AAA010101AAA')", program.Table("gMaestraSAT"), InstalledProgram.Rfc);

            List<int[]> days = null;
            Within(120, () =>
            {
                program.SignIn();
                // as the requests' window (xANC710010) opens it for a user request's dates
                using (var window = new AuditaNET.Forms.xANC510010 { FechaInicial = new DateTime(2024, 1, 10), FechaFinal = new DateTime(2024, 1, 11), isSolicitudUsuario = true })
                {
                    window.Show();
                    Application.DoEvents();
                    var grid = window.Controls.OfType<DevExpress.XtraGrid.GridControl>().Single();
                    days = ((IEnumerable<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_MetadatosSAT_BAL.Diario>)grid.DataSource)
                        .Select(d => new[] { d.Fecha.Day, d.CantidadEmitidosSAT, d.CantidadRecibidoSAT, d.CantidadEmitidosBD, d.CantidadRecibidosBD }).ToList();
                    window.Close();
                }
            });

            Assert.Equal(new[] { new[] { 10, 1, 1, 1, 0 }, new[] { 11, 0, 1, 0, 0 } }, days);
        }

        [Fact]
        public void ANRD_CopiesTheSatPaymentsTheErpLacksIntoTheErpDatabase()
        {
            // two SAT payments in AuditaNET, each settling one invoice
            for (int n = 1; n <= 2; n++)
            {
                program.Sql("INSERT INTO gMaestraSAT (Num_Doc, UUIDSAT, FechaPagoSAT, RFCEmisorSAT, RFCReceptorSAT, RazonSocialReceptorSAT, OrigenSAT, TipoComprobanteSAT, CanceladoSAT, MonedaSAT, TipoCambioSAT, MontoPagoSAT) " +
                    "VALUES ({0}0, 'PAGO{0}', '2024-02-0{0}', '{1}', 'CLI010101AAA', 'Cliente', 'Clientes', 'Pago', 0, 'MXN', 1, 116)", n, InstalledProgram.Rfc);
                program.Sql("INSERT INTO [{0}] (Num_Doc, OperacionIdSAT, FechaPagoSAT) VALUES ({1}, '{1}0', '2024-02-0{1}')", program.Table("ComplementosPagosPagoSAT"), n);
                program.Sql("INSERT INTO [{0}] (Num_Doc, OperacionIdSAT, IdDocumentoSAT, MonedaDRSAT, TipoCambioDRSAT, NumParcialidadSAT, ImpPagadoSAT) VALUES ({1}, '{1}', 'FACT{1}', 'MXN', '1', '1', '116')",
                    program.Table("ComplementosPagosDoctoRelacionadoSAT"), n);
            }
            // the ERP's database (ANRE1's settings): its payments table already holds the first invoice's payment
            string columns = "id INT, [Version] NVARCHAR(10), RFCEmisor NVARCHAR(20), OrigenComprobante NVARCHAR(10), TipoComprobante NVARCHAR(10), IdDocumentoPago NVARCHAR(50), " +
                "SeriePago NVARCHAR(50), FolioPago NVARCHAR(50), UUIDPago NVARCHAR(50), ClaveProveedor NVARCHAR(50), RFCProveedor NVARCHAR(50), RazonSocialProveedor NVARCHAR(500), " +
                "FechaPago DATETIME, FormaPago NVARCHAR(20), Moneda NVARCHAR(20), TipoCambio FLOAT, MontoPago FLOAT, FechaRegistro DATETIME, SerieFactura NVARCHAR(50), FolioFactura NVARCHAR(50), " +
                "UUIDFactura NVARCHAR(50), FechaFacturacion DATETIME, MonedaDR NVARCHAR(20), TipoCambioDR FLOAT, Parcialidad INT, ImporteFactura FLOAT, ImportePagado FLOAT, SaldoFactura FLOAT, " +
                "Departamento NVARCHAR(50), ReferenciaERP NVARCHAR(50), MetodoPago NVARCHAR(10), Observaciones NVARCHAR(500), Procesado BIT";
            program.Sql("CREATE DATABASE ERP");
            string erp = program.Db.Server.ConnectionString("ERP");
            SqlHelper.ExecuteNonQuery("CREATE TABLE PagosERP (" + columns + ")", erp);
            SqlHelper.ExecuteNonQuery("CREATE TABLE dbPagosERP (" + columns + ")", erp);
            SqlHelper.ExecuteNonQuery("INSERT INTO PagosERP (id, RFCEmisor, UUIDPago, UUIDFactura, MontoPago) VALUES (1, '" + InstalledProgram.Rfc + "', 'PAGO1', 'FACT1', 116)", erp);

            string previous = Environment.CurrentDirectory;
            try
            {
                // the program reads the ERP's settings and this computer's projects from its working folder
                Environment.CurrentDirectory = program.Db.Folder;
                var settings = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_ExternalTable_Info();
                settings.ServerConfig.Add(new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_ExternalTable_InfoServerConfig
                    { Server = "127.0.0.1," + program.Db.Server.Port, UserName = "sa", Password = "StandIn#1", DataBaseName = "ERP", TableName = "PagosERP" });
                settings.SaveToFile("ExternalServerConfigPagos.xml");
                string server = "127.0.0.1," + program.Db.Server.Port;
                new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().SerializeProjects(new List<LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo>
                {
                    new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo { Id = 1, ProjectKey = "1", ConfigurationName = "Demo", EbookServer = server, EbookDatabase = "System",
                        EbookUser = "sa", EbookPassword = "StandIn#1", PasswordServer = server, PasswordDatabase = "Pass", PasswordUser = "sa", PasswordPassword = "StandIn#1",
                        EstuderServer = server, EstuderDatabase = "Estuder", EstuderUser = "sa", EstuderPassword = "StandIn#1" }
                });

                Within(120, () =>
                {
                    program.SignIn();
                    new CLS_MenuOptions("ANRD").PerformOption();
                });
            }
            finally
            {
                Environment.CurrentDirectory = previous;
            }

            var copied = SqlHelper.ExecuteDatatable("SELECT UUIDPago, UUIDFactura, ImportePagado FROM dbPagosERPenSAT", erp).Rows.Cast<System.Data.DataRow>().Select(r => r[0] + " " + r[1] + " " + r[2]);
            Assert.Equal(new[] { "PAGO2 FACT2 116" }, copied);
        }
    }
}
