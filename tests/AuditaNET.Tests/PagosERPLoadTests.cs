using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using AuditaNET.Classes;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>The ERP payments' load of a folder's text files (xERP120011's Cargar), one company.</summary>
    public class PagosERPLoadTests : IClassFixture<ProgramDatabase>
    {
        private const string Rfc = "XAXX010101000";
        private readonly ProgramDatabase db;

        public PagosERPLoadTests(ProgramDatabase db)
        {
            this.db = db;
        }

        /// <summary>A payment line of the layout (fields 1 to 29), with its TipoCambioDR and Moneda given.</summary>
        private static string Line(string moneda, string tipoCambioDR)
        {
            return string.Join("|", "2.0", Rfc, "P", "P", "1", "", "", "", "", "PRO010101BBB", "", "2024-01-10", "03", moneda, "1", "100",
                "2024-01-10", "A", "1", "", "2024-01-05", "MXN", tipoCambioDR, "1", "100", "100", "0", "Compras", "ERP-1");
        }

        /// <summary>Loads the folder holding the given lines as the window does, and gives back the loader.</summary>
        private CLS_PagosERP Load(params string[] lines)
        {
            string folder = Path.Combine(db.Folder, "pagos-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            File.WriteAllLines(Path.Combine(folder, "pagos.txt"), lines);
            CLS_PagosERP loader = null;
            string previous = Environment.CurrentDirectory;
            try
            {
                // the loader reads this computer's projects from its working folder
                Environment.CurrentDirectory = db.Folder;
                string server = "127.0.0.1," + db.Server.Port;
                new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().SerializeProjects(new List<LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo>
                {
                    new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo { Id = 1, ProjectKey = "1", ConfigurationName = "Demo", EbookServer = server, EbookDatabase = "System",
                        EbookUser = "sa", EbookPassword = "StandIn#1", PasswordServer = server, PasswordDatabase = "Pass", PasswordUser = "sa", PasswordPassword = "StandIn#1",
                        EstuderServer = server, EstuderDatabase = "Estuder", EstuderUser = "sa", EstuderPassword = "StandIn#1" }
                });
                AuditaNETTests.Within(60, () =>
                {
                    LORVAVEX.EVRERA.GLOBAL.CONFIG = null;
                    Assert.Equal(string.Empty, new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes.CLS_Execute().Login(new[] { "admin", "admin", "ANDA" }, db.Folder));
                    loader = new CLS_PagosERP
                    {
                        EsMultiempresa = false,
                        ConfigInfo = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP.CLS_ConfigERPInfo { ErroresPath = "errores", ExitososPath = "exitosos" },
                        CompanyInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo { Rfc = Rfc },
                        CallBack = new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack()
                    };
                    loader.LoadFiles(folder);
                });
            }
            finally
            {
                Environment.CurrentDirectory = previous;
            }
            return loader;
        }

        [Fact]
        public void ATextTipoCambioDR_MarksItsRowAndTheLoadGoesOn()
        {
            var loader = Load(Line("MXN", "N/A"), Line("MXN", "1"));

            Assert.Equal(2, loader.dtLayoutPagos.Rows.Count);
            Assert.True((bool)loader.dtLayoutPagos.Rows[0]["HasError"]);
            Assert.Contains("Tipo de Cambio DR", loader.dtLayoutPagos.Rows[0]["Observaciones"].ToString());
            Assert.False((bool)loader.dtLayoutPagos.Rows[1]["HasError"]);
        }

        [Fact]
        public void AFileWithAFailingRowBeforeAGoodOne_GoesToTheErrorFolder()
        {
            var loader = Load(Line("", "1"), Line("MXN", "1"));

            Assert.Equal("errores", loader.FilesToMove.Single().Value);
            Assert.True(loader.resultInfo.ErrorLoad);
        }
    }
}
