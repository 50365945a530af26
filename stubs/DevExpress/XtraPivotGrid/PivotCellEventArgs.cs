// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotCellEventArgs, written from this project's callers.
using System;

namespace DevExpress.XtraPivotGrid
{
    /// <summary>A cell of a pivot grid: its data field, value and the records summarised in it.</summary>
    public class PivotCellEventArgs : EventArgs
    {
        readonly PivotGridControl.Cell cell;

        internal PivotCellEventArgs(PivotGridControl.Cell cell) { this.cell = cell; }

        public PivotGridField DataField { get { return cell.DataField; } }
        public object Value { get { return cell.Value; } }
        public int RowIndex { get { return cell.RowIndex; } }
        public int ColumnIndex { get { return cell.ColumnIndex; } }

        public PivotDrillDownDataSource CreateDrillDownDataSource() { return cell.Owner.DrillDown(cell); }

        /// <summary>The innermost row field of the grid.</summary>
        public PivotGridField RowField { get { return cell.Owner.LastRowField; } }


        /// <summary>The value of a field for this cell (read from its first record).</summary>
        public object GetFieldValue(PivotGridField field)
        {
            return field == null || cell.Records == null || cell.Records.Count == 0 ? null : XtraEditors.ListSource.Field(cell.Records[0], field.FieldName);
        }


        public PivotGridCustomTotal RowCustomTotal { get { return null; } }
        public PivotGridCustomTotal ColumnCustomTotal { get { return null; } }

        public PivotSummaryDataSource CreateSummaryDataSource() { return new PivotSummaryDataSource(cell.Records); }

    }
}
