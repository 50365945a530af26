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

        /// <summary>The SAT's product-key workbook, which the Minetra data server would give, put in the working folder.</summary>
        internal static void PutProductKeysWorkbook(params string[] keys)
        {
            using (var workbook = new ClosedXML.Excel.XLWorkbook())
            {
                var sheet = workbook.AddWorksheet("c_ClaveProdServ");
                sheet.Cell(1, 1).Value = "c_ClaveProdServ";
                sheet.Cell(1, 2).Value = "Descripción";
                for (int i = 0; i < keys.Length; i++)
                {
                    sheet.Cell(i + 2, 1).Value = keys[i];
                    sheet.Cell(i + 2, 2).Value = "Producto " + keys[i];
                }
                workbook.SaveAs(Path.Combine(Environment.CurrentDirectory, "claveprodserv.xlsx"));
            }
        }

        [Fact]
        public void ChkAuditaNET_RunsWithTheSatProductKeysWorkbook_UpToTheHiddenScriptOfThe8020Report_AndRollsBack()
        {
            PutProductKeysWorkbook("01010101", "10101500");
            var ex = Assert.Throws<Exception>(() => new ChkAuditaNET().ExecuteAssemblyBookStructure());
            // Every step before it passes, the load of the keys too (it reads and removes the workbook); the 80/20 clients'
            // report's script is hidden text (CLS_gMaestraDAL.GerReporteVentasClientes8020GenericScript), sent as its numbers.
            Assert.StartsWith("ExecuteAssemblyBookStructure: Error in SqlHelper.ExecuteNonQuery()", ex.Message);
            Assert.Contains("Query: 917284291", ex.Message);
            Assert.False(File.Exists(Path.Combine(Environment.CurrentDirectory, "claveprodserv.xlsx")));
            Assert.Equal(0, Count("SELECT COUNT(*) FROM CONF_BLOQ WHERE Name IN ('CFDIClaveProdServSAT', 'gMaestraSAT', 'ConfPaper')"));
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
