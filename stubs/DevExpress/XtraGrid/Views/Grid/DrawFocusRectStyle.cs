// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid
{
    public enum DrawFocusRectStyle { None, RowFocus }
}
