// Stand-in for DevExpress DevExpress.XtraGrid.Columns.AutoFilterCondition, written from this project's callers.
namespace DevExpress.XtraGrid.Columns
{
    public enum AutoFilterCondition { Default, Like, Equals, Contains, EndsWith }
}
