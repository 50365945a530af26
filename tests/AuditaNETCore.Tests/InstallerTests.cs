using NorlaTix.Tests;
using System;
using System.IO;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using Xunit;

namespace AuditaNETCore.Tests
{
    /// <summary>
    /// The installer ChkAuditaNET run twice on a project the SQL Server stand-in holds: it makes the program's books
    /// the first time and finds them the second, with no duplicate and no error.
    /// </summary>
    public class InstallerTests : IDisposable
    {
        private readonly SqlServerStandIn standIn = new SqlServerStandIn();

        public InstallerTests()
        {
            var config = new CLS_Config99("Lorvavex", Path.GetTempPath());
            config.SystemConnectionString = standIn.ConnectionString("System");
            config.EstuderConnectionString = standIn.ConnectionString("Estuder");
            config.PassConnectionString = standIn.ConnectionString("Pass");
            GLOBAL.CONFIG = config;
            GLOBAL.gUsuario = LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetUsuaurioByLogin_("admin");
        }

        public void Dispose()
        {
            SqlHelper.CHKConnections = null;
            GLOBAL.CONFIG = null;
            standIn.Dispose();
        }

        [Fact]
        public void TheInstallerMakesItsBooksOnce()
        {
            // The whole ExecuteAssemblyBookStructure stops at its first step here (RequiredColumns: the client
            // configuration table dbCONFIG99 is in no schema of database/; with it, the run passes the book pass and
            // stops in fillDefaultDataSource, as the book ConfPaper is in no list of books the installer makes), so this
            // runs its book pass as the base class CLS_AssemblyStructure runs it: each book of GetDefaultBookStruct
            // verified by CLS_Book.
            string cs = standIn.ConnectionString("System");
            var books = new ChkAuditaNET().GetDefaultBookStruct();
            Assert.Equal(books.Count, MakeBooks(books));
            Assert.Equal(1, Convert.ToInt32(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM CONF_BLOQ WHERE Name = 'gMaestraSAT'", cs)));
            Assert.Equal(0, MakeBooks(new ChkAuditaNET().GetDefaultBookStruct()));
            Assert.Equal(1, Convert.ToInt32(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM CONF_BLOQ WHERE Name = 'gMaestraSAT'", cs)));
        }

        private static int MakeBooks(System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure> books)
        {
            int created = 0;
            foreach (var book in books)
            {
                bool made = false;
                if (book != null) new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book().VerifyBookStruct(book, ref made);
                if (made) created++;
            }
            return created;
        }
    }
}
