// Stand-in for DevExpress DevExpress.XtraGrid.Columns.ColumnFilterInfo, written from this project's callers.
namespace DevExpress.XtraGrid.Columns
{
    /// <summary>A filter on one column, as a filter expression.</summary>
    public class ColumnFilterInfo
    {
        public ColumnFilterInfo() { }
        public ColumnFilterInfo(string filterString) { FilterString = filterString; }
        public string FilterString { get; set; }
    }
}
