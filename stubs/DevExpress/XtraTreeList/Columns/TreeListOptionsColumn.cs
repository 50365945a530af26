// Stand-in for DevExpress DevExpress.XtraTreeList.Columns.TreeListOptionsColumn, written from this project's callers.
namespace DevExpress.XtraTreeList.Columns
{
    public class TreeListOptionsColumn
    {
        public bool AllowEdit { get; set; } = true;
        public bool ReadOnly { get; set; }
    }
}
