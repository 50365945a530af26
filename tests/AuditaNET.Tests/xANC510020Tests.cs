using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ClosedXML.Excel;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>The SAT's daily count beside the database's, xANC510020 (ANRS).</summary>
    public class xANC510020Tests : IClassFixture<InstalledProgram>
    {
        private readonly InstalledProgram program;

        public xANC510020Tests(InstalledProgram program)
        {
            this.program = program;
        }

        [Fact]
        public void SummaryExportedToExcel_KeepsEachCountUnderItsSource()
        {
            // one CFDI the company issued on 10 October 2024 in the database, none reported by the SAT
            program.Sql("INSERT INTO [{0}] (Num_Doc, UUIDSAT, FechaFacturacionSAT, RFCEmisorSAT, RFCReceptorSAT) VALUES (1, '11111111-1111-1111-1111-111111111111', '2024-10-10 09:00', '{1}', 'AAA010101AAA')", program.Table("gMaestraSAT"), InstalledProgram.Rfc);
            string workbook = Path.Combine(program.Db.Folder, "resumen.xlsx");
            var flags = BindingFlags.NonPublic | BindingFlags.Instance;
            Func<object, string, object> field = (o, name) => typeof(AuditaNET.Forms.SATWSProcess.xANC510020).GetField(name, flags).GetValue(o);
            Action<object, string> click = (o, name) => typeof(AuditaNET.Forms.SATWSProcess.xANC510020).GetMethod(name, flags).Invoke(o, new object[] { null, null });

            AuditaNETTests.Within(120, () =>
            {
                program.SignIn();
                // the save dialog answered with the workbook's path, the messages closed
                var ticker = new Timer { Interval = 200 };
                ticker.Tick += (s, e) =>
                {
                    foreach (Form dialog in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
                    {
                        var save = dialog.GetType().GetField("owner", flags)?.GetValue(dialog) as FileDialog;
                        if (save == null)
                        {
                            dialog.Close();
                            continue;
                        }
                        ((ComboBox)typeof(FileDialog).GetField("fileNameComboBox", flags).GetValue(save)).Text = workbook;
                        ((Button)typeof(FileDialog).GetField("openSaveButton", flags).GetValue(save)).PerformClick();
                    }
                };
                ticker.Start();
                try
                {
                    // loaded without being shown, whose first showing searches this month, runs its recommendations and closes
                    using (var window = new AuditaNET.Forms.SATWSProcess.xANC510020 { MesAtras = 0 })
                    {
                        click(window, "xANC510020_Load");
                        // October 2024 searched
                        ((DevExpress.XtraEditors.ComboBoxEdit)field(window, "AniocomboBoxEdit")).SelectedItem = 2024;
                        ((DevExpress.XtraEditors.ComboBoxEdit)field(window, "MescomboBoxEdit")).SelectedIndex = 10;
                        click(window, "SearchsimpleButton_Click");
                        var grid = (DevExpress.XtraGrid.GridControl)field(window, "ResumengridControl");
                        DateTime until = DateTime.Now.AddSeconds(60);
                        while (!(grid.DataSource is DataTable && ((DataTable)grid.DataSource).Rows.Count == 31 && window.bEnableEvents) && DateTime.Now < until)
                        {
                            Application.DoEvents();
                            System.Threading.Thread.Sleep(50);
                        }
                        Assert.Equal(31, ((DataTable)grid.DataSource).Rows.Count);
                        // "Exportar a Excel"
                        click(window, "ExcelLieanlbarButtonItem_ItemClick");
                    }
                }
                finally
                {
                    ticker.Stop();
                }
            });

            using (var book = new XLWorkbook(workbook))
            {
                var sheet = book.Worksheet(1);
                var headers = sheet.Row(1).CellsUsed().ToDictionary(c => c.GetString(), c => c.Address.ColumnNumber);
                var day = sheet.RowsUsed().Skip(1).Single(r => r.Cell(headers["Fecha"]).GetDateTime() == new DateTime(2024, 10, 10));
                Assert.Equal(0, day.Cell(headers["SAT"]).GetValue<int>());
                Assert.Equal(1, day.Cell(headers["BD"]).GetValue<int>());
            }
        }

        [Fact]
        public void MonthsBackPastJanuary_SelectTheMonthOfTheYearBefore()
        {
            var flags = BindingFlags.NonPublic | BindingFlags.Instance;
            AuditaNETTests.Within(120, () =>
            {
                program.SignIn();
                // ANRS with as many months back as this month's number (ANRS 1 in January): December of last year
                using (var window = new AuditaNET.Forms.SATWSProcess.xANC510020 { MesAtras = DateTime.Today.Month })
                {
                    typeof(AuditaNET.Forms.SATWSProcess.xANC510020).GetMethod("xANC510020_Load", flags).Invoke(window, new object[] { null, null });
                    Assert.Equal(DateTime.Today.Year - 1, ((DevExpress.XtraEditors.ComboBoxEdit)typeof(AuditaNET.Forms.SATWSProcess.xANC510020).GetField("AniocomboBoxEdit", flags).GetValue(window)).SelectedItem);
                    Assert.Equal(12, ((DevExpress.XtraEditors.ComboBoxEdit)typeof(AuditaNET.Forms.SATWSProcess.xANC510020).GetField("MescomboBoxEdit", flags).GetValue(window)).SelectedIndex);
                }
            });
        }
    }
}
