// Stand-in for DevExpress DevExpress.XtraGrid.ColumnGroupInterval, written from this project's callers.
namespace DevExpress.XtraGrid
{
    public enum ColumnGroupInterval { Default, Value, Date, DateMonth, DateRange, Alphabetical, DisplayText }
}
