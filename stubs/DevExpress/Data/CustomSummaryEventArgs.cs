// Stand-in for DevExpress DevExpress.Data.CustomSummaryEventArgs, written from this project's callers.
using System;

namespace DevExpress.Data
{
    public class CustomSummaryEventArgs : EventArgs
    {
        public object Item { get; set; }
        public int RowHandle { get; set; }
        public object FieldValue { get; set; }
        public object TotalValue { get; set; }
        public CustomSummaryProcess SummaryProcess { get; set; }
        public object Row { get; set; }
        public bool IsTotalSummary { get; set; } = true;
    }
}
