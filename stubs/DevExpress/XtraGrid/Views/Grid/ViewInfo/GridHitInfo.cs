// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo, written from this project's callers.
using DevExpress.XtraGrid.Columns;

namespace DevExpress.XtraGrid.Views.Grid.ViewInfo
{
    /// <summary>What lies under a point of a grid view: a row, a cell, a column header.</summary>
    public class GridHitInfo
    {
        internal GridHitInfo(int rowHandle, GridColumn column, bool inRow, bool inColumnHeader)
        {
            RowHandle = rowHandle; Column = column; InRow = inRow; InColumnPanel = InColumn = inColumnHeader;
        }

        public int RowHandle { get; private set; }
        public GridColumn Column { get; private set; }
        public bool InRow { get; private set; }
        public bool InRowCell { get { return InRow && Column != null; } }
        internal bool InColumn { get; private set; }
        internal bool InColumnPanel { get; private set; }
        public bool InDataRow { get { return InRow; } }
    }
}
