using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using SATProcessCore.EntityObjects;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>The general configuration window (xANC130010) saving into the configuration book, with no configuration stored yet.</summary>
    public class xANC130010Tests : IClassFixture<InstalledProgram>
    {
        private readonly InstalledProgram program;

        public xANC130010Tests(InstalledProgram program)
        {
            this.program = program;
        }

        /// <summary>Opens the window, types the SAT password when one is given, and saves as the Save button does, closing its messages.</summary>
        private void Save(string password)
        {
            AuditaNETTests.Within(120, () =>
            {
                program.SignIn();
                using (var ticker = new Timer { Interval = 200 })
                using (var window = new AuditaNET.Forms.xANC130010())
                {
                    ticker.Tick += (s, e) =>
                    {
                        foreach (Form dialog in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
                        {
                            dialog.DialogResult = DialogResult.OK;
                            dialog.Close();
                        }
                    };
                    ticker.Start();
                    window.Show();
                    Application.DoEvents();
                    if (password != null)
                        ((DevExpress.XtraEditors.TextEdit)typeof(AuditaNET.Forms.xANC130010).GetField("ContrasenaSATtextEdit", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(window)).EditValue = password;
                    typeof(AuditaNET.Forms.xANC130010).GetMethod("SavebarButtonItem_ItemClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(window, new object[] { null, null });
                    window.Close();
                }
            });
        }

        [Fact]
        public void FirstSaveAndASaveWithoutRetyping_StoreThePasswordAndTheListedTypes()
        {
            Save("Ciec#2024");
            var first = new SATProcessCore.BusinessLayer.CLS_GeneralConfig_BAL().GetGeneralConfigInfo();
            // the download, import, monitor and backup types are entries of their lists, not -1
            Assert.Equal(CLS_GeneralConfig_Info.TipoDescarga.Preguntar, first.descargaAutomatica);
            Assert.Equal(CLS_GeneralConfig_Info.TipoRespaldo.Ninguna, first.TypeBackupZip);

            Save(null);
            Assert.Equal("Ciec#2024", new SATProcessCore.BusinessLayer.CLS_GeneralConfig_BAL().GetGeneralConfigInfo().ContrasenaSAT);
        }
    }
}
