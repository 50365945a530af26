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
    /// The audit window (option ANAI) on the SQL Server stand-in: the installer's books of the two masters and of the
    /// general configuration, its first configuration and the AuditaNET rights; the month's CFDI the SAT gave and those
    /// the company holds; the window's procedure takes the user's origins as a table-valued parameter.
    /// </summary>
    public class AuditTests : IClassFixture<ProgramDatabase>
    {
        private readonly ProgramDatabase db;

        public AuditTests(ProgramDatabase db)
        {
            this.db = db;
        }

        /// <summary>A window's field by name; null when the window has none.</summary>
        private static object Field(object owner, string name)
        {
            var field = owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public);
            return field == null ? null : field.GetValue(owner);
        }

        /// <summary>
        /// Signs in as admin and installs what the audit windows read: the books of the two masters and of the general
        /// configuration, its first configuration and the AuditaNET rights.
        /// </summary>
        internal static void Install(ProgramDatabase db)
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
        }

        /// <summary>
        /// Opens an audit window and searches as the user would: January 2024, Buscar, yes to the confirmation; hands
        /// back the grid's rows, the five totals (right, SAT only, company only, different, all) and every message the
        /// window showed.
        /// </summary>
        internal static (DataTable Rows, string Totals, List<string> Messages) Audit<T>(Action open) where T : Form
        {
            DataTable rows = null;
            string totals = null;
            var messages = new List<string>();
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
                        messages.Add(string.Join(" ", box.GetType().GetFields(BindingFlags.NonPublic | BindingFlags.Instance).Where(x => x.FieldType == typeof(string)).Select(x => x.GetValue(box))));
                        box.DialogResult = DialogResult.Yes;
                        box.Close();
                        return;
                    }
                    var window = forms.OfType<T>().FirstOrDefault();
                    if (window == null) return;
                    bool failed = messages.Any(m => !m.Contains("¿Desea continuar?"));
                    if (!searched && !failed)
                    {
                        // a window that has a CallBack ends its load making it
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
                    if (!failed && (data == null || data.Rows.Count == 0) && ++waits < 300) return;
                    rows = data;
                    totals = string.Join(",", new[] { "Correctos", "SoloSAT", "SoloEmpresa", "Diferentes", "Todos" }.Select(n => (Field(window, n + "labelControl") as Control)?.Text));
                    window.Close();
                };
                ticker.Start();
                open();
            }
            return (rows, totals, messages);
        }

        [Fact]
        public void TheAuditSetsTheSATsCFDIOfTheMonthBesideTheCompanys()
        {
            AuditaNETTests.Within(240, () =>
            {
                Install(db);
                var books = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
                string cs = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                foreach (var row in new[] {
                    "1, 'U-1', '2024-01-10', 'Proveedores', 'AAA010101AAA', 'Vigente'", "2, 'U-2', '2024-01-12', 'Proveedores', 'BBB010101BBB', 'Cancelado'",
                    "3, 'U-3', '2024-01-20', 'Clientes', 'CCC010101CCC', 'Vigente'", "4, 'U-5', '2024-02-01', 'Proveedores', 'AAA010101AAA', 'Vigente'",
                    "5, 'U-6', '2024-01-21', 'Retenciones', 'AAA010101AAA', 'Vigente'" })
                    SqlHelper.ExecuteNonQuery("INSERT INTO " + books.GetHeaderTableName("gMaestraSAT") + " (Num_Doc, UUIDSAT, FechaFacturacionSAT, OrigenSAT, RFCEmisorSAT, EstatusSAT) VALUES (" + row + ")", cs);
                foreach (var row in new[] { "1, 'U-1', '2024-01-10', 'Proveedores', 'Vigente'", "2, 'U-2', '2024-01-12', 'Proveedores', 'Vigente'", "3, 'U-4', '2024-01-25', 'Clientes', 'Vigente'" })
                    SqlHelper.ExecuteNonQuery("INSERT INTO " + books.GetHeaderTableName("gMaestra") + " (Num_Doc, UUID, FechaFacturacion, Origen, EstatusSAT) VALUES (" + row + ")", cs);

                // a second opening finds the procedure and its table type in place
                for (int opening = 0; opening < 2; opening++)
                {
                    var audit = Audit<AuditaNET.Forms.xANR110014New>(new CLS_MenuOptions("ANAI").PerformOption);
                    Assert.Single(audit.Messages);
                    Assert.Contains("¿Desea continuar?", audit.Messages[0]);
                    Assert.Equal(new[] { "U-1", "U-2", "U-3", "U-4" }, audit.Rows.Rows.Cast<DataRow>().Select(r => (string)r["UUID"]));
                    Assert.Equal("AAA010101AAA", audit.Rows.Rows[0]["RFC"]);
                    Assert.Equal("1,1,1,1,4", audit.Totals);
                }
            });
        }
    }
}
