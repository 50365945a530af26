using System;
using System.Collections.Generic;
using System.Reflection;
using Xunit;

namespace AuditaNET.Tests
{
    /// <summary>The daily-count window (xANC570010): the grid of one range of days and the request ranges it makes from it.</summary>
    public class RequestRangesTests
    {
        private static List<DateTime[]> Ranges(DateTime start, DateTime end, decimal limit, params object[] dayColumnAndCount)
        {
            List<DateTime[]> ranges = null;
            AuditaNETTests.Within(60, () =>
            {
                using (var window = new AuditaNET.Forms.SATWSProcess.xANC570010())
                {
                    Func<string, object[], object> call = (name, args) => window.GetType().GetMethod(name, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(window, args);
                    call("CreateTable", new object[] { start, end });
                    for (int i = 0; i < dayColumnAndCount.Length; i += 3)
                        call("updateTable", new object[] { dayColumnAndCount[i], dayColumnAndCount[i + 1], dayColumnAndCount[i + 2] });
                    ((DevExpress.XtraEditors.SpinEdit)window.GetType().GetField("ComprobantesspinEdit", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(window)).Value = limit;
                    ranges = (List<DateTime[]>)call("GenerateRanges", new object[] { 0 });
                }
            });
            return ranges;
        }

        [Fact]
        public void DayWithMoreDocumentsThanAShortHolds_GetsItsRange()
        {
            var day = new DateTime(2021, 3, 1);
            var ranges = Ranges(day, day, 10000, 0, "SATE", "40000");
            Assert.Single(ranges);
            Assert.Equal(new[] { day, day }, ranges[0]);
        }

        [Fact]
        public void LimitAboveWhatAShortHolds_IsUsed()
        {
            var day = new DateTime(2021, 3, 1);
            var ranges = Ranges(day, day.AddDays(1), 40000, 0, "SATE", "100", 1, "SATE", "200");
            Assert.Single(ranges);
            Assert.Equal(new[] { day, day.AddDays(1) }, ranges[0]);
        }

        [Fact]
        public void RangeAfterAGap_CountsItsFirstDay()
        {
            var day = new DateTime(2021, 3, 1);
            // days 1, 3, 4 and 5 need requests, day 2 is in the database already; the limit is 1000
            var ranges = Ranges(day, day.AddDays(4), 1000, 0, "SATE", "100", 1, "SATE", "5", 1, "BDE", "5", 2, "SATE", "900", 3, "SATE", "200", 4, "SATE", "50");
            var ends = ranges.ConvertAll(r => r[0].Day + "-" + r[1].Day);
            Assert.Equal(new[] { "1-1", "3-4", "5-5" }, ends);
        }
    }
}
