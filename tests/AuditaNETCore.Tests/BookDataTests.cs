using NorlaTix.Tests;
using System;
using System.IO;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Articulo69;
using Xunit;

namespace AuditaNETCore.Tests
{
    /// <summary>
    /// The library's jobs that run without Guardata.Core, against the SQL Server stand-in: the
    /// checks before an export to a Zalbeno database, the history of the Art. 69 / 69-B list checks, the 69-B
    /// list check itself and the list of receipt series.
    /// </summary>
    public class BookDataTests : IClassFixture<BookDataTests.Server>
    {
        public sealed class Server : IDisposable
        {
            public readonly SqlServerStandIn StandIn = new SqlServerStandIn();
            public void Dispose() { StandIn.Dispose(); }
        }

        private readonly SqlServerStandIn standIn;

        public BookDataTests(Server server)
        {
            standIn = server.StandIn;
            var config = new CLS_Config99("Lorvavex", Path.GetTempPath());
            config.SystemConnectionString = standIn.ConnectionString("System");
            GLOBAL.CONFIG = config;
        }

        [Fact]
        public void ZalbenoExportChecksTheGroupCatalogue()
        {
            // the stand-in holds the databases of database/; one of them plays the Zalbeno database
            string cs = standIn.ConnectionString("DbMinetra");
            var export = new CLS_ExportarZalbeno_BAL();

            // no group catalogue: not reachable and not empty
            Assert.False(export.VerificaConexionZalbeno(cs));
            Assert.False(export.CompruebaBaseVaciaZalbeno(cs));

            SqlHelper.ExecuteNonQuery("CREATE TABLE dbCAT_GRUPOS (CLAVE varchar(20), NOMBRE varchar(50))", cs);
            Assert.True(export.VerificaConexionZalbeno(cs));
            Assert.True(export.CompruebaBaseVaciaZalbeno(cs));

            SqlHelper.ExecuteNonQuery("INSERT INTO dbCAT_GRUPOS (CLAVE, NOMBRE) VALUES ('VTA001', 'Ventas')", cs);
            Assert.False(export.CompruebaBaseVaciaZalbeno(cs));

            // the group the XML import creates marks a base that holds only imported data
            SqlHelper.ExecuteNonQuery("INSERT INTO dbCAT_GRUPOS (CLAVE, NOMBRE) VALUES ('XML001', 'XML')", cs);
            Assert.True(export.CompruebaBaseVaciaZalbeno(cs));
        }

        [Fact]
        public void Article69VerificationHistoryIsKeptInItsBook()
        {
            string cs = GLOBAL.CONFIG.SystemConnectionString;
            SqlHelper.ExecuteNonQuery("CREATE TABLE HistorialVerificacionArticulo69 ([CVE_ENC] INT NULL, [CVE_BLOQ] INT NULL, [Num_Doc] INT NOT NULL PRIMARY KEY, [Dato_Id] INT NULL, [Assem_Status] INT NOT NULL DEFAULT 0, "
                + "FechaVerificacion datetime, TotalVericacion int, CantidadEncontrados int, CantidadRFCProveedores int, TotalComprobantesProveedores int, MontoTotalProveedores float, "
                + "CantidadRFCClientes int, TotalComprobantesClientes int, MontoTotalClientes float, TotalComprobantes int, MontoTotalFacturas float, Articulo varchar(10), Message varchar(200), Accion varchar(50))", cs);
            var history = new CLS_HistorialVerificacionArticulo69DAL();
            var info = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69.CLS_HistorialVerificacionArticulo69Info
            {
                FechaVerificacion = new DateTime(2024, 5, 6),
                TotalVericacion = 3,
                CantidadEncontrados = 1,
                CantidadRFCProveedores = 2,
                MontoTotalProveedores = 1500.5,
                Articulo = "69B",
                Message = "1 RFC en la lista",
                Accion = "Revisar"
            };

            int id = history.Insert(info);
            var saved = history.GetEntityObject(id);

            Assert.NotNull(saved);
            Assert.Equal(new DateTime(2024, 5, 6), saved.FechaVerificacion.Date);
            Assert.Equal(3, saved.TotalVericacion);
            Assert.Equal(1500.5, saved.MontoTotalProveedores);
            Assert.Equal("69B", saved.Articulo);
            Assert.Equal("Revisar", saved.Accion);

            // a deleted entry is not read back
            history.Delete(id);
            Assert.Null(history.GetEntityObject(id));
        }

        [Fact]
        public void Article69BListCheck_ReturnsListedRfcsNotYetInTheBook_AndTodayIsTheDate()
        {
            string cs = GLOBAL.CONFIG.SystemConnectionString;
            SqlHelper.ExecuteNonQuery("INSERT INTO CONF_BLOQ (Name, Status, HeaderTableName) VALUES ('RFCArticulo69B', 0, 'RFCArticulo69B')", cs);
            SqlHelper.ExecuteNonQuery("CREATE TABLE RFCArticulo69B (NUM_DOC INT, RFC NVARCHAR(20), FHA_ALTA DATETIME)", cs);
            SqlHelper.ExecuteNonQuery("CREATE TABLE ln69b (RFC NVARCHAR(20), Nombre NVARCHAR(100), Tipo NVARCHAR(50), InfoSATpresunto NVARCHAR(50), InfoDOFpresunto NVARCHAR(50), InfoDesvirtuaron NVARCHAR(50), "
                + "InfoDefinitivo NVARCHAR(50), FhaSATpresunto NVARCHAR(20), FhaDOFpresunto NVARCHAR(20), FhaSATdesvirtuaron NVARCHAR(20), FhaDOFdesvirtuaron NVARCHAR(20), FhaSATdefinitivos NVARCHAR(20), "
                + "FhaDOFdefinitivos NVARCHAR(20), Descargado BIT, FHA_CAMBIO DATETIME)", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO RFCArticulo69B (NUM_DOC, RFC) VALUES (5, 'AAA010101AAA')", cs);
            string yesterday = DateTime.Today.AddDays(-1).ToString("yyyy-MM-dd 23:00:00");
            SqlHelper.ExecuteNonQuery("INSERT INTO ln69b (RFC, Nombre, Tipo, Descargado, FHA_CAMBIO) VALUES ('AAA010101AAA', 'Uno', 'Definitivo', 1, '" + yesterday + "'), ('BBB010101BBB', 'Dos', 'Presunto', 1, '" + yesterday + "')", cs);
            var list = new CLS_Articulo69BDAL();

            // an RFC of the list that the book does not hold yet comes back with ID 0, to be inserted
            var found = list.GetBoletinadosRFC("'AAA010101AAA','BBB010101BBB'").Select("", "RFC");
            Assert.Equal(new[] { 5, 0 }, new[] { Convert.ToInt32(found[0]["ID"]), Convert.ToInt32(found[1]["ID"]) });

            // a list changed late yesterday was not verified today
            Assert.False(list.isVerifiedToday());
            SqlHelper.ExecuteNonQuery("UPDATE ln69b SET FHA_CAMBIO = '" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "'", cs);
            Assert.True(list.isVerifiedToday());
        }

        [Fact]
        public void SeriesList_GivesTheDefaultsOfEmptyColumns()
        {
            string cs = GLOBAL.CONFIG.SystemConnectionString;
            SqlHelper.ExecuteNonQuery("INSERT INTO CONF_BLOQ (Name, Status, HeaderTableName) VALUES ('Aud_Series', 0, 'SeriesT')", cs);
            SqlHelper.ExecuteNonQuery("CREATE TABLE SeriesT (num_doc INT, rfc NVARCHAR(20), operationtype INT, series NVARCHAR(10), active BIT, nextFolio INT, BookId INT, "
                + "IsRetencion BIT, TimbraFactura NVARCHAR(10), OmitirFactura BIT)", cs);
            SqlHelper.ExecuteNonQuery("INSERT INTO SeriesT (num_doc, rfc, series, active) VALUES (1, 'AAA010101AAA', 'A ', 1)", cs);

            var serie = Assert.Single(new CLS_SerieBAL().GetSeries());

            Assert.Equal("A", serie.Serie);
            Assert.Equal(new long[] { 1, 1, 0 }, new long[] { serie.OperationType, serie.NextFolio, serie.BookId });
            Assert.True(serie.OmitirFactura);
        }
    }
}
