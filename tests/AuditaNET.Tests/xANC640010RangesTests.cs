using System;
using System.Collections.Generic;
using System.Data;
using System.Reflection;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>The date ranges that the SAT web service window (xANC640010) asks for, built from its grid of daily counts.</summary>
    public class xANC640010RangesTests
    {
        private static List<DateTime[]> Ranges(decimal limit, params (int Day, int Count)[] counts)
        {
            List<DateTime[]> ranges = null;
            AuditaNETTests.Within(60, () =>
            {
                var days = new DataTable();
                days.Columns.Add("Fecha", typeof(DateTime));
                days.Columns.Add("SATE", typeof(int));
                days.Columns.Add("BDE", typeof(int));
                foreach (var count in counts)
                    days.Rows.Add(new DateTime(2023, 3, count.Day), count.Count, DBNull.Value);
                using (var window = new AuditaNET.Forms.SATWSProcess.xANC640010())
                {
                    var grid = (DevExpress.XtraGrid.GridControl)typeof(AuditaNET.Forms.SATWSProcess.xANC640010).GetField("ComprobantesgridControl", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(window);
                    var limitEdit = (DevExpress.XtraEditors.SpinEdit)typeof(AuditaNET.Forms.SATWSProcess.xANC640010).GetField("ComprobantesspinEdit", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(window);
                    grid.DataSource = days;
                    limitEdit.Value = limit;
                    ranges = (List<DateTime[]>)typeof(AuditaNET.Forms.SATWSProcess.xANC640010).GetMethod("GenerateRanges", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(window, new object[] { 0 });
                }
            });
            return ranges;
        }

        [Fact]
        public void DayAfterAGap_CountsTowardsTheLimitOfItsNewRange()
        {
            var ranges = Ranges(5, (1, 3), (3, 3), (4, 3), (5, 3));
            // 3 on the 1st; the 3rd (3) and the 4th (3) reach the limit of 5; the 5th starts anew
            Assert.Equal(new[] { "03-01..03-01", "03-03..03-04", "03-05..03-05" }, ranges.ConvertAll(r => r[0].ToString("MM-dd") + ".." + r[1].ToString("MM-dd")).ToArray());
        }

        [Fact]
        public void DayWithMoreThan32767Documents_IsItsOwnRange()
        {
            var ranges = Ranges(10000, (1, 40000), (2, 100));
            // 40000 on the 1st reach the limit of 10000 alone; the 2nd starts anew
            Assert.Equal(new[] { "03-01..03-01", "03-02..03-02" }, ranges.ConvertAll(r => r[0].ToString("MM-dd") + ".." + r[1].ToString("MM-dd")).ToArray());
        }
    }
}
