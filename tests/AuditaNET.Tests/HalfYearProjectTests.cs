using System;
using System.Data;
using System.IO;
using System.Reflection;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>The payroll export window (Talvatec xANC740010) choosing the project of a month from the companies' file (empresasConfig.xml).</summary>
    public class HalfYearProjectTests
    {
        [Fact]
        public void EmptyHalfYearValue_FallsBackToTheProjectAlreadySelected()
        {
            var companies = new DataSet();
            companies.ReadXml(new StringReader("<NewDataSet><COMPANIES><RFC>AAA010101AAA</RFC><Semestre1_2024></Semestre1_2024></COMPANIES></NewDataSet>"));
            string selected = null;
            AuditaNETTests.Within(60, () =>
            {
                using (var window = new AuditaNET.Forms.Talvatec.xANC740010())
                {
                    MethodInfo verify = typeof(AuditaNET.Forms.Talvatec.xANC740010).GetMethod("VerifySelectProject", BindingFlags.NonPublic | BindingFlags.Instance,
                        null, new[] { typeof(int), typeof(int), typeof(string), typeof(DataSet) }, null);
                    selected = (string)verify.Invoke(window, new object[] { 3, 2024, "AAA010101AAA", companies });
                }
            });
            // no project is assigned to the half-year, so the export keeps the project it started on
            Assert.Equal(string.Empty, selected);
        }
    }
}
