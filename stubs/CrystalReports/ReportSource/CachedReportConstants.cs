// Stand-in for Crystal Reports CrystalDecisions.ReportSource.CachedReportConstants, written from this project's callers.
using System;

namespace CrystalDecisions.ReportSource
{
    public static class CachedReportConstants
    {
        /// <summary>How long a cached report is kept when its wrapper names no other time.</summary>
        public static readonly TimeSpan DEFAULT_TIMEOUT = TimeSpan.FromMinutes(360);
    }
}
