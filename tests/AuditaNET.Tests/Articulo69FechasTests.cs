using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>The dates of the Article 69/69B verification window (xANP200111) as the web service sends them, on the SQL Server stand-in.</summary>
    public class Articulo69FechasTests : IClassFixture<ProgramDatabase>
    {
        private readonly ProgramDatabase db;

        public Articulo69FechasTests(ProgramDatabase db)
        {
            this.db = db;
        }

        [Fact]
        public void AfternoonDateWithTheSpanishMarker_KeepsItsDay()
        {
            AuditaNETTests.Within(120, () =>
            {
                LORVAVEX.EVRERA.GLOBAL.CONFIG = null;
                Assert.Equal(string.Empty, new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes.CLS_Execute().Login(new[] { "admin", "admin", "ANFH" }, db.Folder));
                using (var window = new AuditaNET.Forms.Articulo69.xANP200111())
                {
                    Assert.Equal("15/03/2024 ", window.ValidarFecha("15/03/2024 03:30:00 p.m."));
                    Assert.Equal(new System.DateTime(2024, 3, 15, 15, 30, 0), window.ValidarFecha2("15/03/2024 03:30:00 p.m."));
                }
            });
        }
    }
}
