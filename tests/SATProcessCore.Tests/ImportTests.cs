using System;
using System.IO;
using ImportCFDI.BusinessLayer;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BusinessLayer;
using ReaderCFDI.Loader;
using Xunit;

namespace SATProcessCore.Tests
{
    /// <summary>
    /// The import of the downloaded CFDI (a folder or zip of XML files) into the project's SAT
    /// master book gMaestraSAT, which the book's installer creates.
    /// </summary>
    public class ImportTests : IClassFixture<Project>, IDisposable
    {
        private readonly Project _project;
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "satproc-import-" + Guid.NewGuid().ToString("N"));

        public ImportTests(Project project)
        {
            _project = project;
            _project.Reset();
            GLOBAL.CONFIG = new CLS_Config99("Lorvavex", _project.Folder);
            GLOBAL.CONFIG.Read();
            Directory.CreateDirectory(_folder);
            ProjectDb.Run(_project.System, "IF OBJECT_ID(N'gMaestraSAT', N'U') IS NULL CREATE TABLE gMaestraSAT ([CVE_ENC] INT NULL, [CVE_BLOQ] INT NULL, [Num_Doc] INT NOT NULL PRIMARY KEY, [Dato_Id] INT NULL, [Assem_Status] INT NOT NULL DEFAULT 0, " +
                "UUIDSAT NVARCHAR(36), RFCEmisorSAT NVARCHAR(13), RFCReceptorSAT NVARCHAR(13), FechaFacturacionSAT DATETIME, FechaCertificacionSAT DATETIME, FechaTimbradoSAT DATETIME, AnioSAT INT, MesSAT INT, OrigenSAT NVARCHAR(20), CanceladoSAT BIT)");
        }

        private static string Cfdi(string uuid, string emisor, string receptor)
        {
            return "<?xml version=\"1.0\" encoding=\"utf-8\"?>" +
                   "<cfdi:Comprobante xmlns:cfdi=\"http://www.sat.gob.mx/cfd/4\" xmlns:tfd=\"http://www.sat.gob.mx/TimbreFiscalDigital\" Version=\"4.0\" Fecha=\"2024-03-05T10:00:00\" Total=\"1160.00\">" +
                   "<cfdi:Emisor Rfc=\"" + emisor + "\" Nombre=\"Emisor\"/><cfdi:Receptor Rfc=\"" + receptor + "\" Nombre=\"Receptor\"/>" +
                   "<cfdi:Complemento><tfd:TimbreFiscalDigital Version=\"1.1\" UUID=\"" + uuid + "\" FechaTimbrado=\"2024-03-05T10:01:00\"/></cfdi:Complemento></cfdi:Comprobante>";
        }

        [Fact]
        public void IssuedCfdi_IsImportedAsAClientInvoice()
        {
            string uuid = Guid.NewGuid().ToString().ToUpper();
            File.WriteAllText(Path.Combine(_folder, "a.xml"), Cfdi(uuid.ToLower(), "AAA010101AAA", "BBB010101BBB"));

            string errors = new CLS_ImportCFDI(_project.System, "Auditanet", 1).ImportCFDI(_folder, new LoaderSettingsDto { RFCCompany = "AAA010101AAA" });

            Assert.Equal(string.Empty, errors);
            Assert.Equal("Clientes", ProjectDb.Run(_project.System, "SELECT OrigenSAT FROM gMaestraSAT WHERE UUIDSAT = @UUID", ("@UUID", uuid)));
            Assert.Equal(3, Convert.ToInt32(ProjectDb.Run(_project.System, "SELECT MesSAT FROM gMaestraSAT WHERE UUIDSAT = @UUID", ("@UUID", uuid))));
            Assert.False(File.Exists(Path.Combine(_folder, "a.xml")));
        }

        [Fact]
        public void CfdiOfAnotherCompany_IsRefusedAndMovedToTheErrorFolder()
        {
            string errorFolder = Path.Combine(_folder, "ERRORES_IMPORTAR");
            File.WriteAllText(Path.Combine(_folder, "b.xml"), Cfdi(Guid.NewGuid().ToString(), "CCC010101CCC", "BBB010101BBB"));

            string errors = new CLS_ImportCFDI(_project.System, "Auditanet", 1).ImportCFDI(_folder, new LoaderSettingsDto { RFCCompany = "AAA010101AAA", FolderErrorsDefault = errorFolder });

            Assert.Equal("b.xml: El CFDI no pertenece a la compañia AAA010101AAA", errors);
            Assert.True(File.Exists(Path.Combine(errorFolder, "b.xml")));
        }

        public void Dispose()
        {
            try { Directory.Delete(_folder, true); } catch { }
        }
    }
}
