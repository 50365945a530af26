using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>The imported SAT invoices' window (option ANFH F M: xANR190010 of every project) on the SQL Server stand-in.</summary>
    public class xANR190010Tests : IClassFixture<ProgramDatabase>
    {
        private readonly ProgramDatabase db;

        public xANR190010Tests(ProgramDatabase db)
        {
            this.db = db;
        }

        [Fact]
        public void SearchOfEveryProjectWithNoProjectChosen_TellsTheUser()
        {
            var messages = new List<string>();
            AuditaNETTests.Within(120, () =>
            {
                LORVAVEX.EVRERA.GLOBAL.CONFIG = null;
                Assert.Equal(string.Empty, new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes.CLS_Execute().Login(new[] { "admin", "admin", "ANFH" }, db.Folder));
                using (var ticker = new Timer { Interval = 200 })
                using (var window = new AuditaNET.Forms.xANR190010 { TypeData = AuditaNET.Forms.xANR190010.TypeCFDI.Facturas, Multiempresa = true })
                {
                    ticker.Tick += (s, e) =>
                    {
                        var box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name.Contains("MessageBox"));
                        if (box == null) return;
                        messages.Add(string.Join(" ", box.GetType().GetFields(BindingFlags.NonPublic | BindingFlags.Instance).Where(x => x.FieldType == typeof(string)).Select(x => x.GetValue(box))));
                        box.Close();
                    };
                    ticker.Start();
                    window.Show();
                    Application.DoEvents();
                    // Buscar with the project box left empty; the search's thread is given time to run
                    ((Button)window.GetType().GetField("SearchSimpleButton", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(window)).PerformClick();
                    for (DateTime end = DateTime.Now.AddSeconds(3); DateTime.Now < end; System.Threading.Thread.Sleep(50))
                        Application.DoEvents();
                    window.Close();
                }
            });
            Assert.Contains(messages, m => m.Contains("SearchSimpleButton_Click"));
        }
    }
}
