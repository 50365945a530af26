using System;
using System.Data;
using System.IO;
using System.Reflection;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>The metadata analysis window that reads a chosen text file (xANC610013).</summary>
    public class xANC610013Tests
    {
        [Fact]
        public void FileNotSortedByDate_IsReadWhole()
        {
            string path = Path.Combine(Path.GetTempPath(), "xANC610013_" + Guid.NewGuid().ToString("N") + ".txt");
            File.WriteAllText(path,
                "Uuid~RfcEmisor~NombreEmisor~RfcReceptor~NombreReceptor~RfcPac~FechaEmision~FechaCertificacionSat~Monto~EfectoComprobante~Estatus~FechaCancelacion\r\n" +
                "A1~AAA010101AAA~Uno~BBB010101BBB~Dos~PAC010101AAA~2024-03-01 10:00:00~2024-03-01 10:01:00~100.00~I~1~\r\n" +
                "A2~AAA010101AAA~Uno~BBB010101BBB~Dos~PAC010101AAA~2024-03-02 10:00:00~2024-03-02 10:01:00~200.00~I~1~\r\n" +
                "A3~AAA010101AAA~Uno~BBB010101BBB~Dos~PAC010101AAA~2024-03-01 10:00:00~2024-03-01 10:01:00~300.00~I~1~\r\n");
            DataTable table = null;
            try
            {
                AuditaNETTests.Within(60, () =>
                {
                    using (var window = new AuditaNET.Forms.SATProcess.xANC610013())
                        table = (DataTable)window.GetType().GetMethod("FileToTable", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(window, new object[] { path });
                });
            }
            finally
            {
                File.Delete(path);
            }
            Assert.Equal(3, table.Rows.Count);
        }
    }
}
