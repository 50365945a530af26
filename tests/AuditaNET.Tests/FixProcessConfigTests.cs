using System;
using System.IO;
using System.Reflection;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>The duplicate NUM_DOC fix window (xANU410010) and its projects' file (ConfigFixProcess.xml).</summary>
    public class FixProcessConfigTests
    {
        [Fact]
        public void EditingAVerifyOnlyProject_ShowsItsVerifyFlag()
        {
            string folder = Path.Combine(Path.GetTempPath(), "auditanet-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            File.WriteAllText(Path.Combine(folder, "ConfigFixProcess.xml"), "<?xml version=\"1.0\" standalone=\"yes\"?><DocumentElement><FiltersExportExcel>" +
                "<No>1</No><ProjectId>1</ProjectId><Project>Demo</Project><Process>NUM_DOC Duplicado</Process><IsVerify>true</IsVerify>" +
                "</FiltersExportExcel></DocumentElement>");
            string previous = Environment.CurrentDirectory;
            bool verify = false;
            try
            {
                Environment.CurrentDirectory = folder;
                AuditaNETTests.Within(60, () =>
                {
                    using (new DialogCloser())
                    using (var window = new AuditaNET.Forms.Talvatec.Utilerias.xANU410010())
                    {
                        var type = typeof(AuditaNET.Forms.Talvatec.Utilerias.xANU410010);
                        type.GetMethod("LoadConfig", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(window, null);
                        var check = (DevExpress.XtraEditors.CheckEdit)type.GetField("IsVerifyCheckEdit", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(window);
                        // Modificar on the only row
                        type.GetMethod("EditBarButtonItem_ItemClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(window, new object[] { null, null });
                        verify = check.Checked;
                    }
                });
            }
            finally
            {
                Environment.CurrentDirectory = previous;
                try { Directory.Delete(folder, true); } catch { }
            }
            Assert.True(verify);
        }
    }
}
