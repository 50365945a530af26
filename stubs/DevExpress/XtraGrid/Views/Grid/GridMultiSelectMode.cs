// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid
{
    public enum GridMultiSelectMode { CheckBoxRowSelect }
}
