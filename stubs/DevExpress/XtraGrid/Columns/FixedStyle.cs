// Stand-in for DevExpress DevExpress.XtraGrid.Columns.FixedStyle, written from this project's callers.
namespace DevExpress.XtraGrid.Columns
{
    public enum FixedStyle { None, Left, Right }
}
