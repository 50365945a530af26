using System;
using System.IO;
using System.Reflection;
using ClosedXML.Excel;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>The bank statement converter (option CXLS: xANP100010).</summary>
    public class BankStatementTests
    {
        [Fact]
        public void AccountNumberWithLeadingZeros_IsWrittenAsGiven()
        {
            // the rate book is read from the current folder, the statement is named as typed in the input box
            string rates = Path.Combine(Environment.CurrentDirectory, "TipoDeCambio.xlsx");
            bool ownRates = !File.Exists(rates);
            string name = "estado" + Guid.NewGuid().ToString("N");
            string outDir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
            string output = LORVAVEX.EVRERA.Funciones.mod_path_(outDir) + name + "_Procesado.xls";
            string cuenta = null;
            Directory.CreateDirectory(outDir);
            try
            {
                if (ownRates)
                    using (var book = new XLWorkbook())
                    {
                        var sheet = book.Worksheets.Add("TC");
                        sheet.Cell(1, 1).Value = "FECHA";
                        sheet.Cell(1, 2).Value = "TC";
                        sheet.Cell(2, 1).Value = "2024-03-01";
                        sheet.Cell(2, 2).Value = "17";
                        book.SaveAs(rates);
                    }
                using (var book = new XLWorkbook())
                {
                    var sheet = book.Worksheets.Add("Marzo");
                    string[][] rows =
                    {
                        new[] { "CUENTA", "0012345", "BANAMEX", "DOLARES", "NO" },
                        new[] { "FECHA", "DESCRIPCIÓN", "DEPÓSITOS", "RETIROS", "SALDO" },
                        new[] { "2024-03-01", "Pago", "100", "", "100" },
                    };
                    for (int r = 0; r < rows.Length; r++)
                        for (int c = 0; c < rows[r].Length; c++)
                            sheet.Cell(r + 1, c + 1).Value = rows[r][c];
                    book.SaveAs(name + ".xlsx");
                }
                AuditaNETTests.Within(120, () =>
                {
                    using (new DialogCloser())
                    using (var window = new AuditaNET.Forms.Utilerias.xANP100010())
                    {
                        window.Show();
                        System.Windows.Forms.Application.DoEvents();
                        Func<string, object> field = n => typeof(AuditaNET.Forms.Utilerias.xANP100010).GetField(n, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(window);
                        ((DevExpress.XtraEditors.ComboBoxEdit)field("BancocomboBoxEdit")).SelectedIndex = 1;
                        ((DevExpress.XtraEditors.ButtonEdit)field("DirectorioDeEntradabuttonEdit")).Text = name + ".xlsx";
                        ((DevExpress.XtraEditors.ButtonEdit)field("DirectorioDeSalidabuttonEdit")).Text = outDir;
                        typeof(AuditaNET.Forms.Utilerias.xANP100010).GetMethod("BuildBarButtonItem_ItemClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(window, new object[] { null, null });
                        window.Close();
                    }
                });
                using (var stream = File.OpenRead(output))
                using (var book = new XLWorkbook(stream))
                    cuenta = book.Worksheet(1).Cell(2, 2).GetString();
            }
            finally
            {
                File.Delete(name + ".xlsx");
                File.Delete(output);
                Directory.Delete(outDir, true);
                if (ownRates)
                    File.Delete(rates);
            }
            Assert.Equal("0012345", cuenta);
        }
    }
}
