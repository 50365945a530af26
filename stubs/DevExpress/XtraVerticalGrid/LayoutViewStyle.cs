// Stand-in for DevExpress DevExpress.XtraVerticalGrid.LayoutViewStyle, written from this project's callers.
namespace DevExpress.XtraVerticalGrid
{
    public enum LayoutViewStyle { SingleRecordView, MultiRecordView }
}
