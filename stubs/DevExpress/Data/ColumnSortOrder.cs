// Stand-in for DevExpress DevExpress.Data.ColumnSortOrder, written from this project's callers.
namespace DevExpress.Data
{
    public enum ColumnSortOrder { None, Ascending, Descending }
}
