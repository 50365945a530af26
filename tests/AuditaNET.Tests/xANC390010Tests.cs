using System;
using System.Data;
using System.Linq;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>The SAT metadata import window (xANC390010) on the SQL Server stand-in.</summary>
    public class xANC390010Tests : IClassFixture<ProgramDatabase>
    {
        private readonly ProgramDatabase db;

        public xANC390010Tests(ProgramDatabase db)
        {
            this.db = db;
        }

        [Fact]
        public void ImportOfARowThatCannotBeMapped_ListsTheRowWithItsError()
        {
            DataTable result = null;
            AuditaNETTests.Within(120, () =>
            {
                LORVAVEX.EVRERA.GLOBAL.CONFIG = null;
                Assert.Equal(string.Empty, new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes.CLS_Execute().Login(new[] { "admin", "admin", "ANFD" }, db.Folder));
                foreach (var book in new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ChkAuditaNET().GetDefaultBookStruct().Where(b => b != null && b.Book.Name == "gBitacoraSAT"))
                {
                    bool made = false;
                    new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book().VerifyBookStruct(book, ref made);
                }
                var process = typeof(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_SATProcess);
                var config = process.GetField("GeneralConfig");
                config.SetValue(null, Activator.CreateInstance(config.FieldType));
                // one metadata row whose dates the SAT left empty, so it cannot be mapped to the master record
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_SATProcess.dtMetadata = null;
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_SATProcess.VerifyMetadataColumns();
                var metadata = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_SATProcess.dtMetadata;
                var row = metadata.NewRow();
                row["UUID"] = "0B1C2D3E-4F50-4617-8293-A4B5C6D7E8F9";
                metadata.Rows.Add(row);
                using (var window = new AuditaNET.Forms.SATProcess.xANC390010())
                    result = window.ImportCFDIs();
            });
            var listed = result.Rows.Find("0B1C2D3E-4F50-4617-8293-A4B5C6D7E8F9");
            Assert.NotNull(listed);
            Assert.False((bool)listed["Importado"]);
            Assert.NotEqual("OK", listed["Resultado"].ToString());
        }
    }
}
