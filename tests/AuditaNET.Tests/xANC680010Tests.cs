using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>The SAT payroll receipts' window (option ANFD 1: xANC680010) on the SQL Server stand-in before the SAT books are made.</summary>
    public class xANC680010Tests : IClassFixture<ProgramDatabase>
    {
        private readonly ProgramDatabase db;

        public xANC680010Tests(ProgramDatabase db)
        {
            this.db = db;
        }

        [Fact]
        public void SearchWhoseQueryFails_LeavesTheWindowReadyToSearchAgain()
        {
            var messages = new List<string>();
            AuditaNETTests.Within(120, () =>
            {
                LORVAVEX.EVRERA.GLOBAL.CONFIG = null;
                Assert.Equal(string.Empty, new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes.CLS_Execute().Login(new[] { "admin", "admin", "ANFD" }, db.Folder));
                // the general configuration's book and rows, and the AuditaNET rights, as ANAI's test makes them
                foreach (var book in new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ChkAuditaNET().GetDefaultBookStruct().Where(b => b != null && b.Book.Name == "SATBrowserConfig"))
                {
                    bool made = false;
                    new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book().VerifyBookStruct(book, ref made);
                }
                new SATProcessCore.BusinessLayer.CLS_GeneralConfig_BAL().FillDefaultDAtabase();
                new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL().VerifyAuditaNetPermissions();
                using (var ticker = new Timer { Interval = 200 })
                using (var window = new AuditaNET.Forms.xANC680010 { Satellite = AuditaNET.Forms.xANC680010.SatelliteId.AuditaNet })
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
                    // Buscar twice, the search's thread given time to end each time
                    var search = (Button)window.GetType().GetField("SearchSimpleButton", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(window);
                    for (int click = 0; click < 2; click++)
                    {
                        search.PerformClick();
                        for (DateTime end = DateTime.Now.AddSeconds(3); DateTime.Now < end; System.Threading.Thread.Sleep(50))
                            Application.DoEvents();
                    }
                    window.Close();
                }
            });
            Assert.Equal(2, messages.Count(m => m.Contains("No se han podido obtener los recibos")));
        }
    }
}
