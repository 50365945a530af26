// Stand-in for DevExpress DevExpress.XtraGrid.GridSummaryItem, written from this project's callers.
using System;
using System.Collections.Generic;
using DevExpress.Data;

namespace DevExpress.XtraGrid
{
    /// <summary>A total over a field of the shown rows (sum, count, min, max, average), shown with DisplayFormat.</summary>
    public class GridSummaryItem
    {
        public GridSummaryItem() { }
        public GridSummaryItem(SummaryItemType summaryType, string fieldName, string displayFormat)
        {
            SummaryType = summaryType; FieldName = fieldName; DisplayFormat = displayFormat;
        }

        public SummaryItemType SummaryType { get; set; } = SummaryItemType.None;
        public string FieldName { get; set; }
        public string DisplayFormat { get; set; }
        public object Tag { get; set; }

        /// <summary>The value computed when the grid last showed its totals.</summary>
        public object SummaryValue { get; internal set; }

        internal object Compute(IEnumerable<object> values)
        {
            int count = 0;
            decimal sum = 0;
            decimal? min = null, max = null;
            foreach (var v in values)
            {
                if (v == null || v is DBNull) continue;
                count++;
                if (SummaryType == SummaryItemType.Count) continue;
                decimal d;
                try { d = Convert.ToDecimal(v); } catch (Exception) { continue; }
                sum += d;
                if (min == null || d < min) min = d;
                if (max == null || d > max) max = d;
            }
            switch (SummaryType)
            {
                case SummaryItemType.Count: return count;
                case SummaryItemType.Sum: return sum;
                case SummaryItemType.Min: return min;
                case SummaryItemType.Max: return max;
                case SummaryItemType.Average: return count == 0 ? (object)null : sum / count;
                default: return null;
            }
        }

        internal string GetDisplayText(object value)
        {
            if (string.IsNullOrEmpty(DisplayFormat)) return Convert.ToString(value);
            try { return DisplayFormat.Contains("{") ? string.Format(DisplayFormat, value) : string.Format("{0:" + DisplayFormat + "}", value); }
            catch (FormatException) { return Convert.ToString(value); }
        }
    }
}
