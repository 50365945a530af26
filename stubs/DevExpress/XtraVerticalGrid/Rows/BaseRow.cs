// Stand-in for DevExpress DevExpress.XtraVerticalGrid.Rows.BaseRow, written from this project's callers.
using System.Collections.Generic;

namespace DevExpress.XtraVerticalGrid.Rows
{
    public class BaseRow
    {
        public BaseRow() { Properties.Changed = () => { if (Grid != null) Grid.Build(); }; }

        internal VGridControl Grid { get; set; }
        public string Name { get; set; }
        public RowProperties Properties { get; } = new RowProperties();
        public VGridRows ChildRows { get; } = new VGridRows(null);
        public bool Visible { get; set; } = true;
    }
}
