using System;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Text;
using NorlaTix.Common;
using NorlaTix.Entities;
using Xunit;

namespace NorlaTix.Tests
{
    /// <summary>
    /// Storing and reading back files the way AuditaNET keeps SAT packages: a book, its field
    /// NombreZip and the package name, routed by StorageFileConfigurations.
    /// </summary>
    public class StorageManagerTests : IClassFixture<SqlServerStandIn>, IDisposable
    {
        private readonly string _connectionString;
        private readonly string _blobs = Path.Combine(Path.GetTempPath(), "norlatix-blobs-" + Guid.NewGuid().ToString("N"));
        private readonly int _bookId = new Random().Next(100, 100000);

        public StorageManagerTests(SqlServerStandIn sql)
        {
            _connectionString = sql.ConnectionString("System");
        }

        private void Configure(int bookId, string type, string connectionString, string container)
        {
            using (var connection = new SqlConnection(_connectionString))
            using (var command = new SqlCommand("INSERT INTO StorageFileConfigurations (BookId, FieldName, ConnectionType, ConnectionString, ContainerName) VALUES (@BookId, @FieldName, @Type, @ConnectionString, @Container)", connection))
            {
                command.Parameters.AddWithValue("@BookId", bookId);
                command.Parameters.AddWithValue("@FieldName", bookId == 0 ? "" : "NombreZip");
                command.Parameters.AddWithValue("@Type", type);
                command.Parameters.AddWithValue("@ConnectionString", AESHelper.Encrypt(connectionString));
                command.Parameters.AddWithValue("@Container", container);
                connection.Open();
                command.ExecuteNonQuery();
            }
        }

        private Document NewDocument(int documentId, string content) => new Document
        {
            BookId = _bookId,
            BookSection = "E",
            FieldName = "NombreZip",
            DocumentId = documentId,
            FileName = "paquete" + documentId + ".zip",
            FileData = new MemoryStream(Encoding.UTF8.GetBytes(content)),
            UserName = "ADM",
            ProjectId = 1
        };

        private Filter FilterFor(int documentId) => new Filter
        {
            BookId = _bookId,
            FieldName = "NombreZip",
            BookSection = "E",
            FileName = "paquete" + documentId + ".zip",
            ProjectId = 1
        };

        private static string Read(Document document) => new StreamReader(document.FileData).ReadToEnd();

        [Fact]
        public void SaveDocument_StoresTheFileInItsOwnTableAndGetDocumentReadsItBack()
        {
            Configure(_bookId, "DATABASE", _connectionString, "Paquetes SAT " + _bookId);
            var storage = new StorageManager(_connectionString);

            storage.SaveDocument(NewDocument(5, "contenido del paquete"));
            Document read = storage.GetDocument(FilterFor(5));

            Assert.Equal("contenido del paquete", Read(read));
            Assert.Equal("ADM", read.UserName);
            Assert.Equal("PaquetesSAT" + _bookId, read.FolderOrTable);
        }

        [Fact]
        public void SaveDocument_AgainForTheSameDocumentReplacesTheFile()
        {
            Configure(_bookId, "DATABASE", _connectionString, "Reemplazos " + _bookId);
            var storage = new StorageManager(_connectionString);

            storage.SaveDocument(NewDocument(7, "primera versión"));
            storage.SaveDocument(NewDocument(7, "segunda versión"));

            Assert.Equal("segunda versión", Read(storage.GetDocument(FilterFor(7))));
        }

        [Fact]
        public void DeleteDocument_RemovesTheFileAndMarksItsLogEntryDeleted()
        {
            Configure(_bookId, "DATABASE", _connectionString, "Borrados " + _bookId);
            var storage = new StorageManager(_connectionString);
            storage.SaveDocument(NewDocument(9, "para borrar"));

            storage.DeleteDocument(FilterFor(9));

            Assert.Equal(0, Convert.ToInt32(Scalar("SELECT COUNT(*) FROM [Borrados" + _bookId + "]")));
            Assert.True(Convert.ToInt32(Scalar("SELECT NUM_DOC FROM StorageFiles WHERE BookId = " + _bookId + " AND [FileName] = 'paquete9.zip'")) < 0);
        }

        [Fact]
        public void GetDocument_OfAFileWhoseRowIsGoneGivesNoDocument()
        {
            Configure(_bookId, "DATABASE", _connectionString, "Consultas " + _bookId);
            var storage = new StorageManager(_connectionString);
            storage.SaveDocument(NewDocument(15, "ya no existe"));
            Scalar("DELETE FROM [Consultas" + _bookId + "]");

            Assert.Null(storage.GetDocument(FilterFor(15)));
        }

        private object Scalar(string query)
        {
            using (var connection = new SqlConnection(_connectionString))
            using (var command = new SqlCommand(query, connection))
            {
                connection.Open();
                return command.ExecuteScalar();
            }
        }

        [Fact]
        public void SaveDocument_ABookConfiguredForBlobStorageKeepsTheFileAsABlobOfTheProject()
        {
            Configure(_bookId, "AZUREBLOB", "BlobEndpoint=" + new Uri(_blobs).AbsoluteUri + ";AccountName=prueba", "Paquetes SAT");
            var storage = new StorageManager(_connectionString);

            storage.SaveDocument(NewDocument(11, "en la nube"));

            string blob = Directory.GetFiles(Path.Combine(_blobs, "1", "paquetes-sat")).Single();
            Assert.Equal(".zip", Path.GetExtension(blob));
            Assert.Equal("en la nube", Read(storage.GetDocument(FilterFor(11))));
        }

        [Fact]
        public void GetDocument_AFileNeverLoggedIsReadFromTheLegacyUploadsOrTheBookTable()
        {
            // dbFilesUploaded and the book tables belong to the eBook framework, which makes them at run
            // time; dbCONF_BLOQ is the schema's view of the book catalogue (CONF_BLOQ).
            Scalar("IF OBJECT_ID(N'dbFilesUploaded', N'U') IS NULL CREATE TABLE dbFilesUploaded (Cve_Bloq INT, TipoSec NVARCHAR(1), Campo NVARCHAR(128), Enc_Det INT, [FileName] NVARCHAR(260), FileData VARBINARY(MAX))");
            Scalar("CREATE TABLE Libro" + _bookId + " (NUM_DOC INT, Notas NVARCHAR(100))");
            Scalar("INSERT INTO CONF_BLOQ (Id, Name, Status) VALUES (" + _bookId + ", 'Libro" + _bookId + "', 0)");
            Scalar("INSERT INTO Libro" + _bookId + " (NUM_DOC, Notas) VALUES (4, 'texto del libro')");
            Scalar("INSERT INTO dbFilesUploaded (Cve_Bloq, TipoSec, Campo, Enc_Det, [FileName], FileData) VALUES (" + _bookId + ", 'E', 'NombreZip', 3, 'paquete3.zip', 0x414243)");
            var storage = new StorageManager(_connectionString);

            Assert.Equal("ABC", Read(storage.GetDocument(FilterFor(3))));
            Assert.Equal("texto del libro", Read(storage.GetDocument(new Filter { BookId = _bookId, FieldName = "Notas", DocumentId = 4, ProjectId = 1 })));
        }

        [Fact]
        public void SaveDocument_IsRefusedForTheLegacyStorage()
        {
            Configure(_bookId, "LEGACY", _connectionString, "");
            var storage = new StorageManager(_connectionString);

            var error = Assert.Throws<Exception>(() => storage.SaveDocument(NewDocument(13, "x")));
            Assert.Equal("Don't save files with the legacy method", error.Message);
        }

        public void Dispose()
        {
            try { Directory.Delete(_blobs, true); } catch { }
        }
    }
}
