using System.Data;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>The projects' status report (xANC750010) and the messages it keeps for a company's summary.</summary>
    public class ProjectsStatusTests
    {
        [Fact]
        public void SummaryWhoseLaterRowLacksTheRfc_KeepsTheEarlierRowsMessages()
        {
            var summary = new DataTable();
            foreach (string column in new[] { "RFC", "RAZONSOCIAL", "FIELVigencia", "CSDVigencia", "AUDITANET", "GUARDATA", "PagosErpProveedor", "PagosErpCliente" })
                summary.Columns.Add(column);
            summary.Rows.Add("AAA010101AAA", "", "", "", "", "", "", "");
            summary.Rows.Add("", "Empresa Dos", "", "", "", "", "", "");
            string messages = null;
            AuditaNETTests.Within(60, () =>
            {
                using (var window = new AuditaNET.Forms.Dalnolio.xANC750010())
                    messages = window.VerificarErroresResumen(summary)[0];
            });
            Assert.Contains("No esta definido la Razon Social", messages);
            Assert.Contains("No esta definido el RFC", messages);
        }
    }
}
