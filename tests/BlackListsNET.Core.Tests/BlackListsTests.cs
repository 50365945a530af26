using NorlaTix.Tests;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Process;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Process;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace BlackListsNET.Core.Tests
{
    /// <summary>
    /// The SQL Server stand-in with the project's databases, and the program's configuration pointing
    /// at it, as BlackListsNET.exe loads them before a menu option runs (the sign-in and the licence
    /// are behind the caller: the tests begin after them).
    /// </summary>
    public sealed class ProgramDatabase : IDisposable
    {
        public SqlServerStandIn Server { get; } = new SqlServerStandIn();

        public ProgramDatabase()
        {
            var config = new LORVAVEX.EVRERA.BusinessLayer.CLS_Config99("LORVAVEX.INI", System.IO.Path.GetTempPath());
            config.SystemConnectionString = Server.ConnectionString("System");
            config.PassConnectionString = Server.ConnectionString("Pass");
            config.EstuderConnectionString = Server.ConnectionString("Estuder");
            config.CONN_STRING_SIST = config.EstuderConnectionString;
            config.CONN_STRING_PASS = config.PassConnectionString;
            config.CONN_STRING_BOOK = config.SystemConnectionString;
            LORVAVEX.EVRERA.GLOBAL.CONFIG = config;
            LORVAVEX.EVRERA.GLOBAL.gUsuario = LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetUsuaurioByLogin_("admin");
        }

        public void Execute(string sql)
        {
            SqlHelper.ExecuteNonQuery(sql, Server.ConnectionString("System"));
        }

        public void Dispose()
        {
            Server.Dispose();
        }
    }

    public class BlackListsTests : IClassFixture<ProgramDatabase>
    {
        private readonly ProgramDatabase db;

        public BlackListsTests(ProgramDatabase db)
        {
            this.db = db;
        }

        /// <summary>Runs the option and hands each form it opens to the check, then closes it.</summary>
        private static List<Form> RunOption(string key, Action<Form> check, params string[] parameters)
        {
            var seen = new List<Form>();
            var timer = new Timer { Interval = 300 };
            timer.Tick += (s, e) =>
            {
                foreach (Form form in Application.OpenForms.Cast<Form>().ToList())
                {
                    if (seen.Contains(form) || !form.Visible) continue;
                    seen.Add(form);
                    check(form);
                    form.Close();
                }
            };
            timer.Start();
            try
            {
                var runner = new MenuOptionRunner(key);
                runner.ParameterList.AddRange(parameters);
                runner.PerformOption();
            }
            finally
            {
                timer.Stop();
                timer.Dispose();
            }
            return seen;
        }

        [Fact]
        public void MenuKey_OpensTheListSettingsWithTheSavedFolders()
        {
            db.Execute("CREATE TABLE [ConfiguracionLN] ([Id] INT IDENTITY(1,1) PRIMARY KEY, [CONF_DIRDESCARGAXML] NVARCHAR(400), [CONF_DIRDESCARGACSV] NVARCHAR(400), [IdProject] INT, [CONF_PROJECTCODE] NVARCHAR(50))");
            db.Execute("INSERT INTO [ConfiguracionLN] ([CONF_DIRDESCARGAXML], [CONF_DIRDESCARGACSV], [IdProject], [CONF_PROJECTCODE]) VALUES ('/listas/xml/', '/listas/csv/', 0, '1')");
            string csv = null, xml = null;

            List<Form> opened = RunOption("Menu\\BlackListsNET\\mAdmonClnts", form =>
            {
                var settings = (ConfigurationForm)form;
                csv = settings.csvFolderTextBox.Text;
                xml = settings.xmlFolderTextBox.Text;
            });

            Assert.Single(opened);
            Assert.Equal("/listas/csv/", csv);
            Assert.Equal("/listas/xml/", xml);
        }

        [Fact]
        public void InvoiceView_WithoutTheDirection_OpensNothing()
        {
            Assert.Empty(RunOption("Menu\\BlackListsNET\\AdmonClnts\\View", form => { }, "1"));
        }

        /// <summary>The installer's books of one structure, as CHKBlackListsNET's base install creates them.</summary>
        private sealed class Books : LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure
        {
            public override string GetAssemblyName() { return "BlackListsNET"; }

            public override List<LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure> GetDefaultBookStruct()
            {
                return new List<LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure> { new CLS_EstatusInvestigacionBAL().GetBookStructure(GetAssemblyName()) };
            }
        }

        [Fact]
        public void InvestigationStatuses_AreInstalledOnceAndListedByTheirBooksKey()
        {
            new Books().ExecuteAssemblyBookStructure();
            var statuses = new CLS_EstatusInvestigacionBAL();

            Assert.True(statuses.InstallDefaultValues());
            Assert.False(statuses.InstallDefaultValues());
            var list = statuses.ListaEstatusInvestigacion().Rows.Cast<System.Data.DataRow>().ToList();

            Assert.Equal(new[] { "En estudio", "Legal", "Judicial", "En investigacion" }, list.Select(r => r["BK_Estatus_EstatusInvestigacion"].ToString()));
            Assert.Equal(new[] { 1, 2, 3, 4 }, list.Select(r => Convert.ToInt32(r["Id"])));
        }

        [Fact]
        public void Verification_WithoutTheExecutionType_IsRefused()
        {
            var error = Assert.Throws<Exception>(() => RunOption("Menu\\BlackListsNET\\Verification", form => { }));
            Assert.Equal("Es necesario ingresar un valor del tipo de ejecución.", error.Message);
        }

        [Fact]
        public void Digitizer_MatchesTheRfcToTheCompanysSupplierOrClient()
        {
            db.Execute("INSERT INTO [CONF_BLOQ] ([Name], [HeaderTableName], [Status]) VALUES ('eSupplier', 'eSupplier', 0)");
            db.Execute("INSERT INTO [CONF_BLOQ] ([Name], [HeaderTableName], [Status]) VALUES ('eClient', 'eClient', 0)");
            new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.CLS_SupplierDAL().InsertRecord(new CLS_SupplierInfo { Clave = "P1", RFC = "AAA010101AAA", RazonSocial = "Proveedor Uno" });
            int supplierId = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.CLS_SupplierDAL().InsertRecord(new CLS_SupplierInfo { Clave = "P2", RFC = "BBB010101BBB", RazonSocial = "Proveedor Dos" });
            int supplierBook = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book().GetId("eSupplier");
            var process = new CLS_LorvavexProcess_Info { Id = 1, NAME = "Digitalizador", SERVER0 = false, FORM = true };

            var digitizer = new CLS_DigitalizadorBL(process) { RFC = "BBB010101BBB", Origen = CLS_Enums_Info.OriginType.Proveedores };
            bool found = true;
            List<object> supplier = digitizer.GetClientOrSupplierData(ref found);

            var unknown = new CLS_DigitalizadorBL(process) { RFC = "ZZZ010101ZZZ", Origen = CLS_Enums_Info.OriginType.Clientes };
            bool foundUnknown = true;
            List<object> none = unknown.GetClientOrSupplierData(ref foundUnknown);

            Assert.True(found);
            Assert.Equal(new object[] { supplierBook, supplierId }, supplier.ToArray());
            Assert.True(foundUnknown);
            Assert.Equal(new object[] { 0, 0 }, none.ToArray());
        }

        [Fact]
        public void Digitizer_AfterAFailedSearch_TheNextSearchEndsWithoutErrors()
        {
            db.Execute("INSERT INTO [CONF_BLOQ] ([Name], [HeaderTableName], [Status]) VALUES ('BookNameOfDigitalization', 'Digitalizados69', 0)");
            var digitizer = new CLS_DigitalizadorBL(new CLS_LorvavexProcess_Info { Id = 1, NAME = "Digitalizador", SERVER0 = false, FORM = false }) { RFC = "CCC010101CCC", Origen = CLS_Enums_Info.OriginType.Clientes };

            digitizer.Start();
            Assert.StartsWith("1$%&0$%&GetListaDocumentos()", digitizer.strResult);
            db.Execute("CREATE TABLE [Digitalizados69] ([Id] INT, [BookId] INT, [DocId] INT, [RFC] NVARCHAR(13), [Tipo_Articulo] INT, [Descripcion] NVARCHAR(100), [FileData] INT, [FileName] NVARCHAR(100), [FileFullName] NVARCHAR(100), [FileType] NVARCHAR(10), [FileSizeDoc] INT, [Observaciones] NVARCHAR(100))");
            digitizer.Start();

            Assert.Equal("1$%&1$%&OK", digitizer.strResult);
        }

        [Fact]
        public void ListProcedures_InstalledAgainAfterTheDownload_AreKept()
        {
            db.Execute("CREATE PROCEDURE [dbo].[uFillGridListaNegraIndividual_A69_Prov] (@Usuario VARCHAR(10), @Origen INT) AS BEGIN SELECT 1 AS Registros END");
            db.Execute("CREATE PROCEDURE [dbo].[uFillGridListaRoja_A69] (@BandVerificar INT, @Origen INT) AS BEGIN SELECT 69 AS Registros END");

            new LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.CLS_Articulo69DAL().VerifyDefaultProceduresA69(true);

            Assert.Equal(69, Convert.ToInt32(SqlHelper.ExecuteScalar("EXEC [dbo].[uFillGridListaRoja_A69] 1, 1", db.Server.ConnectionString("System"))));
        }

        [Fact]
        public void Verification_TemporaryListTable_IsCreatedWithTheListColumns()
        {
            var columns = new System.Data.DataTable("Columns") { Columns = { "Name", "TipoDato", "LongDato" } };
            columns.Rows.Add("Activo", "Logico", "");
            columns.Rows.Add("RFC", "Text", "13");
            var list = new System.Data.DataSet { Tables = { columns } };
            using (var connection = new System.Data.SqlClient.SqlConnection(db.Server.ConnectionString("System")))
            {
                connection.Open();
                Assert.Equal(string.Empty, new LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.Download.CLS_DownloadDAL().CreateTableTMP(list, "#TMP_Lista", connection));

                var table = SqlHelper.ExecuteDatatable("SELECT * FROM #TMP_Lista", connection);
                Assert.Equal(new[] { "Id", "Activo", "RFC" }, table.Columns.Cast<System.Data.DataColumn>().Select(c => c.ColumnName));
            }
        }

        [Fact]
        public void Verification_BeforeTheListCatalogExists_ReturnsTheErrorRow()
        {
            string layout = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "Articulo69.xml");
            System.IO.File.WriteAllText(layout, "<Layout><Emisor><Element>RFC</Element><Type>STRING</Type></Emisor><Emisor><Element>Nombre</Element><Type>STRING</Type></Emisor></Layout>");
            using (var connection = new System.Data.SqlClient.SqlConnection(db.Server.ConnectionString("System")))
            {
                connection.Open();
                var result = new LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.Verification.CLS_VerificationDAL().ValidateListArticle69_V2(layout, connection, db.Server.ConnectionString("System"));

                var error = Assert.Single(result.Rows.Cast<System.Data.DataRow>());
                Assert.True((bool)error["Error"]);
                Assert.NotEmpty(error["Info"].ToString());
            }
        }

        [Fact]
        public void QRCode_Insert_StoresTheCodeAndReturnsItsId()
        {
            db.Execute("INSERT INTO [CONF_BLOQ] ([Name], [HeaderTableName], [Status]) VALUES ('eFact_QRCode', 'eFact_QRCode', 0)");
            db.Execute("CREATE TABLE [eFact_QRCode] ([Id] INT IDENTITY(1,1) PRIMARY KEY, [Iniciales] NVARCHAR(10), [ComprobanteBookId] INT, [ComprobanteId] INT, [Direction] INT, [QRCode] VARBINARY(MAX))");

            int id = new LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.CLS_QRCodeDAL().Insert(new CLS_QRCodeInfo { ComprobanteBookId = 99, ComprobanteId = 7, QRCode = new byte[] { 1, 2, 3 } });

            Assert.Equal(1, id);
            Assert.Equal(7, Convert.ToInt32(SqlHelper.ExecuteScalar("SELECT [ComprobanteId] FROM [eFact_QRCode] WHERE [Id] = 1", db.Server.ConnectionString("System"))));
        }
    }

    /// <summary>
    /// The installer (Menu\BlackListsNET\ComputeBlackListsNET) on a new project, after the project check that a new
    /// installation runs first (it makes the built-in books, such as the process book iProcess, that the buttons need).
    /// </summary>
    public class InstallerTests
    {
        /// <summary>What a run without a form reports to its caller's context (what a form's callback would be handed).</summary>
        private sealed class Steps : System.Threading.SynchronizationContext
        {
            public readonly List<LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo> Reported = new List<LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo>();

            public override void Post(System.Threading.SendOrPostCallback d, object state)
            {
                var fields = d.Target.GetType().GetFields(System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.NonPublic);
                Reported.AddRange(fields.Select(f => f.GetValue(d.Target)).OfType<LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo>());
            }
        }

        [Fact]
        public void Install_AfterTheProjectCheck_LeavesTheVerificationAndVoucherButtons()
        {
            using (var server = new SqlServerStandIn())
            {
                try
                {
                    string address = "127.0.0.1," + server.Port;
                    var project = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo { Id = 1, ProjectKey = "1", ConfigurationName = "Demo", EbookServer = address, EbookDatabase = "System", EbookUser = "sa", EbookPassword = "StandIn#1", PasswordServer = address, PasswordDatabase = "Pass", PasswordUser = "sa", PasswordPassword = "StandIn#1", EstuderServer = address, EstuderDatabase = "Estuder", EstuderUser = "sa", EstuderPassword = "StandIn#1" };
                    Assert.True(new LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project().VerifyProjectDatabases(project));
                    LORVAVEX.EVRERA.GLOBAL.gUsuario = LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetUsuaurioByLogin_("admin");
                    // AuditaNET's payments report, as that satellite's installer leaves it: the voucher buttons go on its subset.
                    new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL().Save(new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo { Name = "RPT_AUDASIENTOSCTAPAGOAUDITANET_LN", SQLStatement = "SELECT 1 AS ID" }, null);

                    Assert.NotEqual(0, new CHKBlackListsNET().ExecuteAssemblyBookStructure());
                    // Run again, as an update does: over the tables, procedures and settings the first run left.
                    new CHKBlackListsNET().ExecuteAssemblyBookStructure();

                    var processes = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button();
                    int integrator = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL().GetOrCreateDefaultIntegrador().Id;
                    var verification = processes.FindBy(new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo { IdConfiguracion = integrator, Prompt = "eBookLN" }).Single();
                    Assert.NotEmpty(processes.DownloadIconImageFile(verification.Id));
                    var vouchers = processes.FindBy(new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo { ProgramName = "RelacionB" }).OrderBy(b => b.Order).ToList();
                    Assert.Equal(new[] { "VERXML", "DESCXML", "VERPDF", "DESCPDF" }, vouchers.Select(b => b.Prompt));
                    Assert.All(vouchers, b => Assert.True(System.IO.File.Exists(b.IconPath)));
                    Assert.All(vouchers, b => Assert.NotEmpty(processes.DownloadIconImageFile(b.Id)));
                    // The ribbon's first group holds the options of the menu "Textos Disponibles 69".
                    var group = SqlHelper.ExecuteDatatable("SELECT I.[FN_Name] FROM [RIBBON_CONFIG] I JOIN [RIBBON_CONFIG] G ON I.[FN_Parent_Id] = G.[FN_Id] WHERE G.[FN_Name] = 'Catalogo Textos Disponibles' ORDER BY I.[FN_Order]", LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString);
                    Assert.Equal(new[] { "Consulta 69", "Digitalizar artículo 69 escaneado" }, group.Rows.Cast<System.Data.DataRow>().Select(r => r[0].ToString()));

                    // The local verification of the suppliers against article 69 through the library's entry (no process id,
                    // so no ServerZero), with the list settings emptied: it records itself in the history book, then stops at the settings.
                    // A 69-B check of an RFC before the list is downloaded fails, and records the failure under 69-B.
                    var verifier = new LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Verification.CLS_VerificationBAL();
                    int log = verifier.GuardarBitacoraVerificacion(0, string.Empty, "769", CLS_Enums_Info.ArticleType.Articulo69B, null, 0, null);
                    var connection = new System.Data.SqlClient.SqlConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);
                    Assert.Throws<Exception>(() => verifier.ValidateIndividualArticulo69B(CLS_Enums_Info.OriginType.Proveedores, "AAA010101AAA", CLS_Enums_Info.VerificationType.Local, ref connection, log, CLS_Enums_Info.SaveInvoiceTotals.NoGuardar, CLS_Enums_Info.InvoicesModule.Guardata));
                    Assert.Equal("69-B", new CLS_HistorialVerificacionArticulo69BAL().GetEntityObject(log).Articulo);

                    SqlHelper.ExecuteNonQuery("DELETE FROM [ConfiguracionLN]", LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);
                    var steps = new Steps();
                    System.Threading.SynchronizationContext.SetSynchronizationContext(steps);
                    new BlackListsNETCore.CLS_Execute().ExecuteOption(string.Empty, "admin admin 2 0 1 0 1 0 1 1", AppDomain.CurrentDomain.BaseDirectory);
                    var history = new CLS_HistorialVerificacionArticulo69BAL().GetLasHistorial("69");
                    Assert.Equal(new[] { "69", "", "769" }, new[] { history.Articulo, history.Message, history.Accion });
                    Assert.Equal("No se pudo generar archivo xml con el nuevo layout!. No es posible obtener los ajustes generales..", steps.Reported.Single(r => r.StepCustom == "ErrorByCall").MssgGral);
                }
                finally
                {
                    System.Threading.SynchronizationContext.SetSynchronizationContext(null);
                    LORVAVEX.EVRERA.GLOBAL.CONFIG = null;
                    LORVAVEX.EVRERA.GLOBAL.gUsuario = null;
                }
            }
        }
    }
}
