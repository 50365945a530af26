// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotCustomAppearanceEventArgs, written from this project's callers.
using DevExpress.Utils;

namespace DevExpress.XtraPivotGrid
{
    /// <summary>Lets a handler colour a pivot cell, reading the row and column field values behind it.</summary>
    public class PivotCustomAppearanceEventArgs : PivotCellEventArgs
    {
        readonly PivotGridControl.Cell cell;

        internal PivotCustomAppearanceEventArgs(PivotGridControl.Cell cell, AppearanceObject appearance) : base(cell) { this.cell = cell; Appearance = appearance; }

        public AppearanceObject Appearance { get; private set; }

        /// <summary>The value of a row or column field for this cell (of its first record).</summary>
        public object GetFieldValue(PivotGridField field)
        {
            return field == null || cell.Records == null || cell.Records.Count == 0 ? null : XtraEditors.ListSource.Field(cell.Records[0], field.FieldName);
        }
    }
}
