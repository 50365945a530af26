// Stand-in for DevExpress DevExpress.XtraGrid.GridFormatRule, written from this project's callers.
using DevExpress.XtraEditors;
using DevExpress.XtraGrid.Columns;

namespace DevExpress.XtraGrid
{
    /// <summary>A conditional format of a grid view: Rule tested on Column's value, coloring the cell or the whole row.</summary>
    public class GridFormatRule
    {
        public string Name { get; set; }
        public GridColumn Column { get; set; }
        internal GridColumn ColumnApplyTo { get; set; }
        public bool ApplyToRow { get; set; }
        public FormatConditionRuleBase Rule { get; set; }
        public bool Enabled { get; set; } = true;
    }
}
