// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotSummaryDataSource, written from this project's callers.
using System.Collections.Generic;

namespace DevExpress.XtraPivotGrid
{
    /// <summary>The records a pivot cell summarises, read field by field.</summary>
    public class PivotSummaryDataSource
    {
        readonly List<object> records;
        internal PivotSummaryDataSource(List<object> records) { this.records = records ?? new List<object>(); }

        public int RowCount { get { return records.Count; } }

        public object GetValue(int rowIndex, PivotGridField field) { return XtraEditors.ListSource.Field(records[rowIndex], field.FieldName); }
        public object GetValue(int rowIndex, string fieldName) { return XtraEditors.ListSource.Field(records[rowIndex], fieldName); }
    }
}
