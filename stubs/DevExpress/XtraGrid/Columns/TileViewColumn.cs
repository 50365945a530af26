// Stand-in for DevExpress DevExpress.XtraGrid.Columns.TileViewColumn, written from this project's callers.
namespace DevExpress.XtraGrid.Columns
{
    public class TileViewColumn : GridColumn
    {
        public DevExpress.XtraGrid.ColumnSortMode SortMode { get; set; }
    }
}
