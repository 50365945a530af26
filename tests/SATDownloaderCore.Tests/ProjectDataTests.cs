using System;
using System.Data.SqlClient;
using System.IO;
using NorlaTix.Tests;
using SATDownloaderCore.Classes;
using Xunit;

namespace SATDownloaderCore.Tests
{
    /// <summary>
    /// The jobs that read and write the project's eBook database: the e.firma taken out for the
    /// PHP process, and the cancellations a download found. The book tables they use are made by
    /// the program's installers at run time; the test makes the columns these jobs touch.
    /// </summary>
    public class ProjectDataTests : IClassFixture<SqlServerStandIn>, IDisposable
    {
        private readonly Global _global;
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "satdl-db-" + Guid.NewGuid().ToString("N"));

        public ProjectDataTests(SqlServerStandIn sql)
        {
            _global = new Global { EbookConnectionString = sql.ConnectionString("System"), ProjectId = 1, ProjectName = "Prueba" };
            Directory.CreateDirectory(_folder);
            Run("IF OBJECT_ID(N'Aud_FielTemporal', N'U') IS NULL CREATE TABLE Aud_FielTemporal (NUM_DOC INT, CVE_BLOQ INT, RFC NVARCHAR(13), ClavePrivada NVARCHAR(100))");
            Run("IF OBJECT_ID(N'dbFilesUploaded', N'U') IS NULL CREATE TABLE dbFilesUploaded (Cve_Bloq INT, TipoSec NVARCHAR(1), Campo NVARCHAR(128), Enc_Det INT, [FileName] NVARCHAR(260), FileData VARBINARY(MAX))");
            Run("IF OBJECT_ID(N'gMaestraSAT', N'U') IS NULL CREATE TABLE gMaestraSAT (NUM_DOC INT, UUIDSAT NVARCHAR(36), CanceladoSAT BIT, FechaCancelacionSAT DATETIME, FHA_CAMBIO DATETIME)");
            Run("IF OBJECT_ID(N'gMetadatosSAT', N'U') IS NULL CREATE TABLE gMetadatosSAT (NUM_DOC INT, UUID NVARCHAR(36), Estatus NVARCHAR(1), FechaCancelacion DATETIME)");
        }

        private object Run(string query, params (string, object)[] parameters)
        {
            using (var connection = new SqlConnection(_global.EbookConnectionString))
            using (var command = new SqlCommand(query, connection))
            {
                foreach (var (name, value) in parameters)
                    command.Parameters.AddWithValue(name, value);
                connection.Open();
                return command.ExecuteScalar();
            }
        }

        [Fact]
        public void Fiel_DownloadLocal_WritesThePasswordCertificateAndKeyOfTheStoredFiel()
        {
            Run("DELETE FROM Aud_FielTemporal");
            Run("INSERT INTO Aud_FielTemporal (NUM_DOC, CVE_BLOQ, RFC, ClavePrivada) VALUES (3, 40, 'AAA010101AAA', 'clave-fiel')");
            Run("INSERT INTO dbFilesUploaded (Cve_Bloq, TipoSec, Campo, Enc_Det, [FileName], FileData) VALUES (40, 'E', 'RutaCertificado', 3, 'fiel.cer', @Data)", ("@Data", new byte[] { 1, 2, 3 }));
            Run("INSERT INTO dbFilesUploaded (Cve_Bloq, TipoSec, Campo, Enc_Det, [FileName], FileData) VALUES (40, 'E', 'RutaKey', 3, 'fiel.key', @Data)", ("@Data", new byte[] { 4, 5 }));

            new Fiel(new SQLFunctions(_global)).DownloadLocal(_folder);

            Assert.Equal("clave-fiel", File.ReadAllText(Path.Combine(_folder, "FIEL.pwd")));
            Assert.Equal(new byte[] { 1, 2, 3 }, File.ReadAllBytes(Path.Combine(_folder, "FIEL.cer")));
            Assert.Equal(new byte[] { 4, 5 }, File.ReadAllBytes(Path.Combine(_folder, "FIEL.key")));
        }

        [Fact]
        public void Fiel_DownloadLocal_TakesCertificateAndKeyFromTheRowOfThePassword()
        {
            Run("DELETE FROM Aud_FielTemporal");
            Run("INSERT INTO Aud_FielTemporal (NUM_DOC, CVE_BLOQ, RFC, ClavePrivada) VALUES (3, 50, 'AAA010101AAA', 'clave-fiel')");
            Run("INSERT INTO Aud_FielTemporal (NUM_DOC, CVE_BLOQ, RFC, ClavePrivada) VALUES (2, 51, 'AAA010101AAA', 'clave-anterior')");
            Run("INSERT INTO dbFilesUploaded (Cve_Bloq, TipoSec, Campo, Enc_Det, [FileName], FileData) VALUES (50, 'E', 'RutaCertificado', 3, 'fiel.cer', @Data)", ("@Data", new byte[] { 1, 2, 3 }));
            Run("INSERT INTO dbFilesUploaded (Cve_Bloq, TipoSec, Campo, Enc_Det, [FileName], FileData) VALUES (50, 'E', 'RutaKey', 3, 'fiel.key', @Data)", ("@Data", new byte[] { 4, 5 }));
            Run("INSERT INTO dbFilesUploaded (Cve_Bloq, TipoSec, Campo, Enc_Det, [FileName], FileData) VALUES (51, 'E', 'RutaCertificado', 2, 'anterior.cer', @Data)", ("@Data", new byte[] { 9 }));

            new Fiel(new SQLFunctions(_global)).DownloadLocal(_folder);

            Assert.Equal("clave-fiel", File.ReadAllText(Path.Combine(_folder, "FIEL.pwd")));
            Assert.Equal(new byte[] { 1, 2, 3 }, File.ReadAllBytes(Path.Combine(_folder, "FIEL.cer")));
        }

        [Fact]
        public void CancelledVerification_MarksTheCompanysCancelledInvoicesOfTheMetadataFile()
        {
            string cancelled = Guid.NewGuid().ToString().ToUpper();
            string valid = Guid.NewGuid().ToString().ToUpper();
            string otherCompany = Guid.NewGuid().ToString().ToUpper();
            foreach (var uuid in new[] { cancelled, valid, otherCompany })
            {
                Run("INSERT INTO gMaestraSAT (NUM_DOC, UUIDSAT, CanceladoSAT) VALUES (1, @UUID, 0)", ("@UUID", uuid));
                Run("INSERT INTO gMetadatosSAT (NUM_DOC, UUID, Estatus) VALUES (1, @UUID, '1')", ("@UUID", uuid));
            }
            File.WriteAllLines(Path.Combine(_folder, "metadata-1.txt"), new[]
            {
                cancelled.ToLower() + "|AAA010101AAA|Prueba|BBB010101BBB|Cliente|2024-01-05 10:00:00|2024-01-05 10:01:00|$1,160.00|Ingreso|Cancelado|2024-02-01 09:30:00",
                valid + "|AAA010101AAA|Prueba|BBB010101BBB|Cliente|2024-01-06 10:00:00|2024-01-06 10:01:00|$580.00|Ingreso|Vigente",
                otherCompany + "|CCC010101CCC|Otro|BBB010101BBB|Cliente|2024-01-07 10:00:00|2024-01-07 10:01:00|$100.00|Ingreso|Cancelado|2024-02-02 09:30:00"
            });
            string output = "TOTAL FOUND: 3\n[METAFILE=metadata-1.txt]";
            var verification = new CancelledVerification(_global, new SQLFunctions(_global), "AAA010101AAA", _folder);

            Assert.Equal(1, verification.VerifyCancelledByUUID(output));
            Assert.Equal(1, verification.VerifyCancelledMetadata(output));

            Assert.True(Convert.ToBoolean(Run("SELECT CanceladoSAT FROM gMaestraSAT WHERE UUIDSAT = @UUID", ("@UUID", cancelled))));
            Assert.Equal(new DateTime(2024, 2, 1, 9, 30, 0), Convert.ToDateTime(Run("SELECT FechaCancelacionSAT FROM gMaestraSAT WHERE UUIDSAT = @UUID", ("@UUID", cancelled))));
            Assert.Equal("0", Run("SELECT Estatus FROM gMetadatosSAT WHERE UUID = @UUID", ("@UUID", cancelled)));
            Assert.False(Convert.ToBoolean(Run("SELECT CanceladoSAT FROM gMaestraSAT WHERE UUIDSAT = @UUID", ("@UUID", valid))));
            Assert.False(Convert.ToBoolean(Run("SELECT CanceladoSAT FROM gMaestraSAT WHERE UUIDSAT = @UUID", ("@UUID", otherCompany))));
            Assert.Equal(0, verification.VerifyCancelledByUUID("TOTAL FOUND: 0"));
        }

        public void Dispose()
        {
            try { Directory.Delete(_folder, true); } catch { }
        }
    }
}
