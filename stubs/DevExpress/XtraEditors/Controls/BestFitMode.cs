// Stand-in for DevExpress DevExpress.XtraEditors.Controls.BestFitMode, written from this project's callers.
namespace DevExpress.XtraEditors.Controls
{
    public enum BestFitMode { None, BestFit, BestFitResizePopup }
}
