using NorlaTix.Tests;
using System;
using System.IO;
using System.Linq;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using SATProcessCore.EntityObjects.Enums;
using Xunit;

namespace AuditaNETCore.Tests
{
    /// <summary>
    /// The metadata analysis's comparison (ANDJ/ANRK, metadata vs downloaded) on the SQL Server stand-in: the CFDI that
    /// the SAT's metadata (book gMetadatosSAT) lists set beside the CFDI downloaded into gMaestraSAT, counted day by day.
    /// </summary>
    public class MetadataTests : IDisposable
    {
        private const string Rfc = "XAXX010101000";
        private readonly SqlServerStandIn standIn = new SqlServerStandIn();
        private readonly string cs;

        public MetadataTests()
        {
            cs = standIn.ConnectionString("System");
            var config = new CLS_Config99("Lorvavex", Path.GetTempPath());
            config.SystemConnectionString = cs;
            GLOBAL.CONFIG = config;
            SqlHelper.ExecuteNonQuery("INSERT INTO CONF_BLOQ (Name, Status, HeaderTableName) VALUES ('eFact_CompanyInfo', 0, 'Compania')", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO CONF_BLOQ (Name, Status, HeaderTableName) VALUES ('gMetadatosSAT', 0, 'Metadatos')", cs);
            SqlHelper.ExecuteNonQuery("CREATE TABLE Compania (NUM_DOC INT, registeredCode NVARCHAR(20), registeredName NVARCHAR(100), telephone NVARCHAR(20), " +
                "partyAddressStreet NVARCHAR(50), partyAddressNoExterior NVARCHAR(10), partyAddressNoInterior NVARCHAR(10), partyAddressNeighborood NVARCHAR(50), " +
                "partyAddressLocation NVARCHAR(50), partyAddresscounty NVARCHAR(50), partyAddressRegion NVARCHAR(50), partyAddressCountry NVARCHAR(50), " +
                "partyAddressZipCode NVARCHAR(10), partyAddressReference NVARCHAR(50))", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO Compania (NUM_DOC, registeredCode, registeredName) VALUES (1, '" + Rfc + "', 'Yo')", cs);
            SqlHelper.ExecuteNonQuery("CREATE TABLE Metadatos (NUM_DOC INT, UUID NVARCHAR(50), RFCEmisor NVARCHAR(20), RfcReceptor NVARCHAR(20), FechaEmision DATETIME)", cs);
            SqlHelper.ExecuteNonQuery("CREATE TABLE gMaestraSAT (Num_Doc INT, UUIDSAT NVARCHAR(50), FechaFacturacionSAT DATETIME, RFCEmisorSAT NVARCHAR(20), RFCReceptorSAT NVARCHAR(20))", cs);
        }

        public void Dispose()
        {
            GLOBAL.CONFIG = null;
            standIn.Dispose();
        }

        [Fact]
        public void TheComparisonSetsTheSatCountsOfEachDayBesideTheDownloadedOnes()
        {
            // the SAT's metadata: on the 10th two issued (one to itself) and one received, on the 11th two received
            Insert("Metadatos", 1, Uuid('1'), "2024-01-10 09:00", Rfc, "AAA010101AAA");
            Insert("Metadatos", 2, Uuid('2'), "2024-01-10 10:00", "BBB010101BBB", Rfc);
            Insert("Metadatos", 3, Uuid('3'), "2024-01-10 11:00", Rfc, Rfc);
            Insert("Metadatos", 4, Uuid('4'), "2024-01-11 12:00", "CCC010101CCC", Rfc);
            Insert("Metadatos", 5, Uuid('5'), "2024-01-11 13:00", "CCC010101CCC", Rfc);
            // downloaded: all of the 10th, one of the 11th's; a short UUID is no CFDI
            Insert("gMaestraSAT", 1, Uuid('1'), "2024-01-10 09:00", Rfc, "AAA010101AAA");
            Insert("gMaestraSAT", 2, Uuid('2'), "2024-01-10 10:00", "BBB010101BBB", Rfc);
            Insert("gMaestraSAT", 3, Uuid('3'), "2024-01-10 11:00", Rfc, Rfc);
            Insert("gMaestraSAT", 4, Uuid('4'), "2024-01-11 12:00", "CCC010101CCC", Rfc);
            Insert("gMaestraSAT", 6, "corto", "2024-01-11 13:00", "CCC010101CCC", Rfc);

            var days = new CLS_MetadatosSAT_BAL(cs).GetListDiariobyFechas(new DateTime(2024, 1, 10), new DateTime(2024, 1, 11), cs, new CLS_BackgroundCallBack(), Search.FindBy.Both);

            Assert.Equal(2, days.Count);
            Assert.Equal(new DateTime(2024, 1, 10), days[0].Fecha);
            Assert.Equal(new[] { 2, 1, 2, 1 }, new[] { days[0].CantidadEmitidosSAT, days[0].CantidadRecibidoSAT, days[0].CantidadEmitidosBD, days[0].CantidadRecibidosBD });
            Assert.Equal(new[] { 0, 2, 0, 1 }, new[] { days[1].CantidadEmitidosSAT, days[1].CantidadRecibidoSAT, days[1].CantidadEmitidosBD, days[1].CantidadRecibidosBD });
        }

        [Fact]
        public void ReleasingAQueuedRequestMovesUpOnlyTheRequestsQueuedBehindIt()
        {
            SqlHelper.ExecuteNonQuery("INSERT INTO CONF_BLOQ (Name, Status, HeaderTableName) VALUES ('SATWSSolicitud', 0, 'Solicitudes')", cs);
            SqlHelper.ExecuteNonQuery("CREATE TABLE Solicitudes (NUM_DOC INT, EstatusAuditaNET INT, PrioridadEnCola INT)", cs);
            // three requests waiting for download (10) at places 1, 2 and 3; the second has just started downloading (7)
            SqlHelper.ExecuteNonQuery("INSERT INTO Solicitudes VALUES (1, 10, 1)", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO Solicitudes VALUES (2, 7, 2)", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO Solicitudes VALUES (3, 10, 3)", cs);

            new CLS_Solicitud_BAL().RemovePriority(2);

            var places = SqlHelper.ExecuteDatatable("SELECT PrioridadEnCola FROM Solicitudes ORDER BY NUM_DOC", cs);
            Assert.Equal(new[] { 1, 0, 2 }, new[] { 0, 1, 2 }.Select(i => Convert.ToInt32(places.Rows[i][0])).ToArray());
        }

        [Fact]
        public void AMetadataFileKeepsItsRowsAndNamesWhateverItsLineEndings()
        {
            string header = "Uuid~RfcEmisor~NombreEmisor~RfcReceptor~NombreReceptor~RfcPac~FechaEmision~FechaCertificacionSat~Monto~EfectoComprobante~Estatus~FechaCancelacion";
            string row1 = Uuid('1') + "~AAA010101AAA~ACME~AAA0101010001~Yo~PAC0101010001~2024-01-10 09:00:00~2024-01-10 09:05:00~100~I~1~";
            string row2 = Uuid('2') + "~BBB010101BBB~Otra~AAA0101010001~Yo~PAC0101010001~2024-01-11 09:00:00~2024-01-11 09:05:00~200~I~1~";
            string lf = Path.GetTempFileName(), crlf = Path.GetTempFileName();
            try
            {
                // a file with LF endings only, and a CRLF file whose issuer name is broken by a bare LF
                File.WriteAllText(lf, header + "\n" + row1 + "\n" + row2 + "\n");
                File.WriteAllText(crlf, header + "\r\n" + row1.Replace("~ACME~", "~AC\nME~") + "\r\n");

                var fromLf = new CLS_AnalisisMetadatos(cs).FileToTable(lf);
                Assert.Equal(new[] { Uuid('1'), Uuid('2') }, fromLf.Rows.Cast<System.Data.DataRow>().Select(r => r["UUID"].ToString().Trim()).Where(u => u.Length > 0).ToArray());
                var fromCrlf = new CLS_AnalisisMetadatos(cs).FileToTable(crlf);
                Assert.Equal("ACME", fromCrlf.Rows[0]["NombreEmisor"]);
            }
            finally
            {
                File.Delete(lf);
                File.Delete(crlf);
            }
        }

        private void Insert(string table, int numDoc, string uuid, string fecha, string emisor, string receptor)
        {
            string columns = table == "Metadatos" ? "NUM_DOC, UUID, FechaEmision, RFCEmisor, RfcReceptor" : "Num_Doc, UUIDSAT, FechaFacturacionSAT, RFCEmisorSAT, RFCReceptorSAT";
            SqlHelper.ExecuteNonQuery(string.Format("INSERT INTO {0} ({1}) VALUES ({2}, '{3}', '{4}', '{5}', '{6}')", table, columns, numDoc, uuid, fecha, emisor, receptor), cs);
        }

        private static string Uuid(char c)
        {
            return new Guid(new string(c, 32)).ToString();
        }
    }
}
