using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using AuditaNET.Classes;
using LORVAVEX.EVRERA.DataAccess;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>
    /// The audit windows for a user who holds the payroll audit right (5) but none of the rights to see clients',
    /// suppliers' or payroll CFDI (0, 1, 2): the rows of those origins come back with RFC and name masked. ANAI runs
    /// its own procedure over the books; the other windows' procedures are not in the repository and are stood in by
    /// procedures that give one row of each origin.
    /// </summary>
    public class AuditMaskingTests : IClassFixture<ProgramDatabase>
    {
        private readonly ProgramDatabase db;

        public AuditMaskingTests(ProgramDatabase db)
        {
            this.db = db;
        }

        private static object Field(object owner, string name)
        {
            var field = owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public);
            return field == null ? null : field.GetValue(owner);
        }

        /// <summary>Opens the window, searches January 2024 (yes to the confirmation) and hands back the grid's rows.</summary>
        private static DataTable Search<T>(Action open) where T : Form
        {
            DataTable rows = null;
            bool searched = false;
            int waits = 0;
            using (var ticker = new Timer { Interval = 200 })
            {
                ticker.Tick += (s, e) =>
                {
                    var forms = Application.OpenForms.Cast<Form>().ToList();
                    var box = forms.FirstOrDefault(f => f.GetType().Name.Contains("MessageBox"));
                    if (box != null)
                    {
                        box.DialogResult = DialogResult.Yes;
                        box.Close();
                        return;
                    }
                    var window = forms.OfType<T>().FirstOrDefault();
                    if (window == null) return;
                    if (!searched)
                    {
                        if (window.GetType().GetField("CallBack", BindingFlags.NonPublic | BindingFlags.Instance) != null && Field(window, "CallBack") == null) return;
                        searched = true;
                        // the windows of a date range (ANAI2, ANEJ) keep the dates they open with
                        var year = Field(window, "AnioSpinEdit") as DevExpress.XtraEditors.SpinEdit;
                        if (year != null) year.EditValue = 2024;
                        var month = Field(window, "MonthComboBoxEdit") as DevExpress.XtraEditors.ComboBoxEdit;
                        if (month != null) month.SelectedIndex = 0;
                        window.BeginInvoke((Action)((Button)Field(window, "SearchSimpleButton")).PerformClick);
                        return;
                    }
                    var data = ((DevExpress.XtraGrid.GridControl)Field(window, "gridControl1")).DataSource as DataTable;
                    if ((data == null || data.Rows.Count == 0) && ++waits < 100) return;
                    rows = data;
                    window.Close();
                };
                ticker.Start();
                open();
            }
            return rows;
        }

        [Fact]
        public void AUserWithoutTheOriginsRights_SeesTheirRowsMasked()
        {
            AuditaNETTests.Within(300, () =>
            {
                LORVAVEX.EVRERA.GLOBAL.CONFIG = null;
                Assert.Equal(string.Empty, new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes.CLS_Execute().Login(new[] { "admin", "admin", "ANAI" }, db.Folder));
                var names = new[] { "gMaestraSAT", "gMaestra", "SATBrowserConfig" };
                foreach (var book in new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ChkAuditaNET().GetDefaultBookStruct().Where(b => b != null && names.Contains(b.Book.Name)))
                {
                    bool made = false;
                    new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book().VerifyBookStruct(book, ref made);
                }
                new SATProcessCore.BusinessLayer.CLS_GeneralConfig_BAL().FillDefaultDAtabase();
                new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL().VerifyAuditaNetPermissions();
                // the user keeps the payroll audit right (5) and loses the three rights to see an origin's CFDI
                SqlHelper.ExecuteNonQuery("DELETE FROM tb_user_rights WHERE id_right IN (0, 1, 2)", LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_PASS);
                string cs = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                SqlHelper.ExecuteNonQuery("INSERT INTO " + new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName("gMaestraSAT") +
                    " (Num_Doc, UUIDSAT, FechaFacturacionSAT, OrigenSAT, RFCEmisorSAT, RazonSocialEmisorSAT, RFCReceptorSAT, EstatusSAT) VALUES (1, 'U-1', '2024-01-15', N'Recibos de Nómina', 'AAA010101AAA', 'Patrón', 'EEE010101EEE', 'Vigente')", cs);
                string month = "SELECT 'U-1' AS UUID, 'Clientes' AS Origen, 'CCC010101CCC' AS {0}, 'Cliente' AS {1}, 'Vigente' AS EstatusSAT, 'Vigente' AS EstatusEmpresa " +
                    "UNION ALL SELECT 'U-2', 'Proveedores', 'PPP010101PPP', 'Proveedor', 'Vigente', 'Vigente' UNION ALL SELECT 'U-3', 'Recibos de Nómina', 'EEE010101EEE', 'Empleado', 'Vigente', 'Vigente'";
                foreach (var procedure in new[] { "usp_RPT_AUDITANET_AUDITORIA", "usp_RPT_AUDITANET_AUDITORIA3", "usp_RPT_AUDITANET_AUDITORIA_FENREVIK" })
                    SqlHelper.ExecuteNonQuery("CREATE PROCEDURE [dbo].[" + procedure + "] (@ANIO INT, @MES INT, @PORFECHATIMBRADO INT, @ORIGEN VARCHAR(200)) AS BEGIN " + string.Format(month, "RFC", "RazonSocial") + " END", cs);
                SqlHelper.ExecuteNonQuery("CREATE PROCEDURE [dbo].[usp_RPT_AUDITANET_AUDITORIA2] (@FINI VARCHAR(50), @FFIN VARCHAR(50), @PORFECHATIMBRADO INT, @ORIGEN VARCHAR(200)) AS BEGIN " + string.Format(month, "RFC", "RazonSocial") + " END", cs);
                SqlHelper.ExecuteNonQuery("CREATE PROCEDURE [dbo].[usp_RPT_AUDITANET_AUDITORIANOMINA] (@FINI VARCHAR(50), @FFIN VARCHAR(50)) AS BEGIN " + string.Format(month, "RFCRECEPTOR", "RAZONSOCIALRECEPTOR") + " END", cs);

                var shown = new Dictionary<string, DataTable>
                {
                    { "ANAI", Search<AuditaNET.Forms.xANR110014New>(new CLS_MenuOptions("ANAI").PerformOption) },
                    { "xANR110014", Search<AuditaNET.Forms.xANR110014>(() => new AuditaNET.Forms.xANR110014().ShowDialog()) },
                    { "ANRL", Search<AuditaNET.Forms.xANR110016>(new CLS_MenuOptions("ANRL").PerformOption) },
                    { "ANCI", Search<AuditaNET.Forms.xANR110114>(new CLS_MenuOptions("ANCI").PerformOption) },
                    { "ANDX", Search<AuditaNET.Forms.xANR110214>(new CLS_MenuOptions("ANDX").PerformOption) },
                    { "ANAI2", Search<AuditaNET.Forms.xANR110015>(new CLS_MenuOptions("ANAI2").PerformOption) },
                    { "ANEJ", Search<AuditaNET.Forms.xANR110115>(new CLS_MenuOptions("ANEJ").PerformOption) },
                };
                foreach (var window in shown)
                {
                    Assert.True(window.Value != null && window.Value.Rows.Count > 0, window.Key + " showed no rows");
                    string rfc = window.Value.Columns.Contains("RFCRECEPTOR") ? "RFCRECEPTOR" : "RFC";
                    string name = window.Value.Columns.Contains("RAZONSOCIALRECEPTOR") ? "RAZONSOCIALRECEPTOR" : "RazonSocial";
                    Assert.All(window.Value.Rows.Cast<DataRow>(), r => Assert.Equal(window.Key + " *****,*****", window.Key + " " + r[rfc] + "," + r[name]));
                }
            });
        }
    }
}
