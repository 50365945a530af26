using NorlaTix.Tests;
using System;
using System.IO;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using Xunit;

namespace AuditaNETCore.Tests
{
    /// <summary>
    /// The service's steps on a request's downloaded packages (CLS_ImportacionCFDI_BAL), on the SQL Server stand-in
    /// with AuditaNET's books made as its installer makes them and the company's data.
    /// </summary>
    public class ServiceTests : IDisposable
    {
        private readonly SqlServerStandIn standIn = new SqlServerStandIn();
        private readonly string folder = Path.Combine(Path.GetTempPath(), "ServiceTests" + Guid.NewGuid().ToString("N"));
        private readonly string cs;

        public ServiceTests()
        {
            Directory.CreateDirectory(folder);
            var config = new LORVAVEX.EVRERA.BusinessLayer.CLS_Config99("Lorvavex", folder);
            config.Server = config.ServerPassword = config.ServerEstuder = "127.0.0.1," + standIn.Port;
            config.Username = config.UsernamePassword = config.UsernameEstuder = "sa";
            config.Password = config.PasswordPassword = config.PasswordEstuder = "StandIn#1";
            config.DbSystem = "System";
            config.DbPass = "Pass";
            config.DbEstuder = "Estuder";
            config.ProjectCode = "1";
            config.ProjectName = "Demo";
            config.LoadXMLSchema();
            config.Save();
            GLOBAL.CONFIG = null;
            Assert.Equal(string.Empty, new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes.CLS_Execute().Login(new[] { "admin", "admin", "ANDA" }, folder));
            cs = standIn.ConnectionString("System");
            foreach (var book in new ChkAuditaNET().GetDefaultBookStruct())
            {
                bool made = false;
                if (book != null) new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book().VerifyBookStruct(book, ref made);
            }
            string company = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = cs }.GetHeaderTableName("eFact_CompanyInfo");
            SqlHelper.ExecuteNonQuery("INSERT INTO [" + company + "] (Num_Doc, CVE_ENC, registeredCode, registeredName) VALUES (1, 1, 'XAXX010101000', 'Demo')", cs);
            new SATProcessCore.BusinessLayer.CLS_GeneralConfig_BAL(cs).Save(new SATProcessCore.EntityObjects.CLS_GeneralConfig_Info { OutputPath = "", DownloadZipPath = Path.Combine(folder, "zips") });
        }

        public void Dispose()
        {
            GLOBAL.CONFIG = null;
            standIn.Dispose();
            try { Directory.Delete(folder, true); } catch { }
        }

        [Fact]
        public void ExtractionReportsFailureWhenTheRequestHasNoPackages()
        {
            var downloads = new SATProcessCore.BusinessLayer.SATWSProcess.CLS_Descarga_BAL(cs);
            string zip = Path.Combine(folder, "paquete_01.zip");
            using (var package = new Ionic.Zip.ZipFile())
            {
                package.AddEntry("AAAAAAAA-0000-4000-8000-000000000001.xml", "<cfdi/>");
                package.Save(zip);
            }
            downloads.Save(new CLS_DescargaInfo { IdSolicitud = "sol-ok", IdPaquete = "paquete_01", NombreZip = "paquete_01.zip", RutaZip = zip });

            // a request whose package is there is extracted into its folder under the downloads path
            Assert.Equal(CLS_EstatusInfo.valEstatus.Extraido, new CLS_ImportacionCFDI_BAL().ExtractionStartProcess(new CLS_SolicitudInfo { Id = 1, IdSolicitud = "sol-ok" }, cs));
            Assert.True(File.Exists(Path.Combine(folder, "zips", "sol-ok", "AAAAAAAA-0000-4000-8000-000000000001.xml")));

            // a request with no downloaded packages has nothing extracted
            Assert.Equal(CLS_EstatusInfo.valEstatus.ExtraccionFallida, new CLS_ImportacionCFDI_BAL().ExtractionStartProcess(new CLS_SolicitudInfo { Id = 2, IdSolicitud = "sol-none" }, cs));
        }
    }
}
