using System;
using System.IO;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using SATProcessCore.BusinessLayer;
using Xunit;

namespace SATProcessCore.Tests
{
    /// <summary>
    /// SATProcess's installer (ServerZero's CHK, ChkSATProcess) on a project that the project check has brought up to
    /// date, in the one transaction it opens over the project's databases.
    /// </summary>
    public class InstallerTests : IClassFixture<Project>
    {
        private readonly Project _project;

        public InstallerTests(Project project)
        {
            _project = project;
            _project.Reset();
            string address = "127.0.0.1," + _project.Sql.Port;
            var info = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo { Id = 1, ProjectKey = "1", ConfigurationName = "Demo", EbookServer = address, EbookDatabase = "System", EbookUser = "sa", EbookPassword = "StandIn#1", PasswordServer = address, PasswordDatabase = "Pass", PasswordUser = "sa", PasswordPassword = "StandIn#1", EstuderServer = address, EstuderDatabase = "Estuder", EstuderUser = "sa", EstuderPassword = "StandIn#1" };
            Assert.True(new LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project().VerifyProjectDatabases(info));
            GLOBAL.CONFIG = new CLS_Config99("Lorvavex", _project.Folder);
            GLOBAL.CONFIG.Read();
            GLOBAL.gUsuario = LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetUsuaurioByLogin_("admin");
        }

        private int Count(string sql, string database) => Convert.ToInt32(ProjectDb.Run(_project.Sql.ConnectionString(database), sql));

        private string State() => string.Join("|",
            Count("SELECT COUNT(*) FROM EmailTemplate_Sist", "System"), Count("SELECT COUNT(*) FROM Notificaciones", "System"), Count("SELECT COUNT(*) FROM DocumentType", "System"),
            Count("SELECT COUNT(*) FROM DBNIVMEN00", "Estuder"), Count("SELECT COUNT(*) FROM DBDBFILE01", "Estuder"), Count("SELECT COUNT(*) FROM RIBBON_CONFIG", "Estuder"), RibbonItems());

        // The ribbon's items that sit in their group under the page "Centro de Descargas" (a top page) and point at SATProcess's menu option of their caption.
        private int RibbonItems() => Count("SELECT COUNT(*) FROM RIBBON_CONFIG i JOIN RIBBON_CONFIG g ON g.FN_Id = i.FN_Parent_Id AND g.FN_ItemType = 1"
            + " JOIN RIBBON_CONFIG p ON p.FN_Id = g.FN_Parent_Id AND p.FN_ItemType = 0 AND p.FN_Parent_Id = 0 AND p.FN_Name = N'Centro de Descargas'"
            + " JOIN DBNIVMEN00 m ON m.Id = i.FN_ItemId AND m.Opcion00 = i.FN_Name AND m.ProgramCode00 = 'SATProcess' WHERE i.FN_ItemType = 2"
            + " AND ((g.FN_Name = N'Operación' AND i.FN_Name IN (N'Nueva Descarga', N'Monitor de Descargas')) OR (g.FN_Name = N'Reportes' AND i.FN_Name IN (N'Cuadres Globales', N'Cuadre Diario')))", "Estuder");

        [Fact]
        public void Chk_CommitsTheTemplatesBodyMenuAndRibbon_AndASecondRunChangesNothing()
        {
            try
            {
                new ChkSATProcess().ExecuteAssemblyBookStructure();
                string first = State();

                // The notifications' templates are written through CoreFoundation's book into the table the installer widens.
                Assert.Equal(1, Count("SELECT COUNT(*) FROM EmailTemplate_Sist WHERE Name = 'SATPROCESS_RESOURCES_VERIFICATION'", "System"));
                Assert.Equal("nvarchar", ProjectDb.Run(_project.System, "SELECT DATA_TYPE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = 'EmailTemplate_Sist' AND COLUMN_NAME = 'Body' AND CHARACTER_MAXIMUM_LENGTH = -1"));
                foreach (string option in new[] { "INSTALL", "ANSH", "ANSI", "ANRQ", "CHK" })
                    Assert.Equal(1, Count("SELECT COUNT(*) FROM DBDBFILE01 WHERE ProgramCode = 'SATProcess' AND Param01 = '&USR &PASS " + option + "'", "Estuder"));
                Assert.Equal(1, Count("SELECT COUNT(*) FROM RIBBON_CONFIG WHERE FN_Name = 'Centro de Descargas' AND FN_ItemType = 0", "Estuder"));
                Assert.Equal(4, RibbonItems());

                Assert.Equal(0, new ChkSATProcess().ExecuteAssemblyBookStructure());
                Assert.Equal(first, State());
            }
            finally
            {
                SqlHelper.CHKConnections = null;
            }
        }

        [Fact]
        public void DefaultStatusCatalog_IsReadWhenTheWorkingDirectoryIsNotTheProgramFolder()
        {
            // a service starts in another directory than its program's
            string start = Environment.CurrentDirectory, elsewhere = Path.Combine(_project.Folder, "cwd");
            Directory.CreateDirectory(elsewhere);
            try
            {
                Environment.CurrentDirectory = elsewhere;
                var rows = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_EstatusBAL("").GetDefaultData();
                Assert.NotEqual(0, rows.Rows.Count);
                Assert.Empty(Directory.GetFiles(elsewhere));
            }
            finally
            {
                Environment.CurrentDirectory = start;
            }
        }
    }
}
