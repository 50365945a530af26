using NorlaTix.Tests;
using System;
using System.IO;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using Xunit;

namespace AuditaNETCore.Tests
{
    /// <summary>
    /// AuditaNET's installers on a project that the project check has brought up to date on the SQL Server stand-in:
    /// ChkAuditaNET (the ribbon's ANAE AUTOSTART) and SATProcessCore's CHKAuditaNET (CHK_SATPROCESS_PROJECTS), each in
    /// the one transaction it opens over the project's databases.
    /// </summary>
    public class InstallerTests : IDisposable
    {
        private readonly SqlServerStandIn standIn = new SqlServerStandIn();
        private readonly string cs;

        public InstallerTests()
        {
            string address = "127.0.0.1," + standIn.Port;
            var project = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo { Id = 1, ProjectKey = "1", ConfigurationName = "Demo", EbookServer = address, EbookDatabase = "System", EbookUser = "sa", EbookPassword = "StandIn#1", PasswordServer = address, PasswordDatabase = "Pass", PasswordUser = "sa", PasswordPassword = "StandIn#1", EstuderServer = address, EstuderDatabase = "Estuder", EstuderUser = "sa", EstuderPassword = "StandIn#1" };
            Assert.True(new LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project().VerifyProjectDatabases(project));
            GLOBAL.gUsuario = LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetUsuaurioByLogin_("admin");
            cs = standIn.ConnectionString("System");
        }

        public void Dispose()
        {
            SqlHelper.CHKConnections = null;
            GLOBAL.CONFIG = null;
            GLOBAL.gUsuario = null;
            standIn.Dispose();
        }

        private int Count(string sql) => Convert.ToInt32(SqlHelper.ExecuteScalar(sql, cs));

        [Fact]
        public void ChkAuditaNET_RunsUpToTheCatalogueOfTheMinetraDataServer_AndRollsBackWithoutIt()
        {
            // Every step before it (the client configuration's column, the books with Paper's, the first rows of the
            // settings books) passes; the SAT's product-key catalogue is downloaded from the Minetra data server, which the
            // first commit gives no address of, and read from the working folder, where it is missing.
            File.Delete(Path.Combine(Environment.CurrentDirectory, "claveprodserv.xlsx"));
            var ex = Assert.Throws<Exception>(() => new ChkAuditaNET().ExecuteAssemblyBookStructure());
            Assert.StartsWith("ExecuteAssemblyBookStructure: Error al leer datos de fichero excel.", ex.Message);
            Assert.Contains("claveprodserv.xlsx", ex.Message);
            Assert.Equal(0, Count("SELECT COUNT(*) FROM CONF_BLOQ WHERE Name IN ('gMaestraSAT', 'ConfPaper', 'ConfigERP')"));
        }

        [Fact]
        public void SatProcessInstaller_MakesItsBooksReportAndSubsetOnce()
        {
            // As CLS_Execute's CHK_SATPROCESS_PROJECTS runs it for each project of Permisos.cfg.
            File.WriteAllText(Path.Combine(SATProcessCore.DataLayer.Permissions.CLS_ProjectPermissionFile_DAL.Directory, "Lorvavex.sys"), "");
            Func<SATProcessCore.BusinessLayer.CHKAuditaNET> installer = () => new SATProcessCore.BusinessLayer.CHKAuditaNET
            {
                EBookConnectionString = cs, PasswordConnectionString = standIn.ConnectionString("Pass"), EstuderConnectionString = standIn.ConnectionString("Estuder"), ProjectID = 1
            };

            Assert.NotEqual(0, installer().ExecuteAssemblyBookStructure());
            Assert.Equal(0, installer().ExecuteAssemblyBookStructure());
            Assert.Equal(1, Count("SELECT COUNT(*) FROM CONF_BLOQ WHERE Name = 'BitacoraCanceladosSAT'"));
            Assert.Equal(1, Count("SELECT COUNT(*) FROM SubSets"));
            Assert.Equal(1, Count("SELECT COUNT(*) FROM sysobjects WHERE name = 'SP_INSERTINTO_BITACORACANCELADOS'"));
        }
    }
}
