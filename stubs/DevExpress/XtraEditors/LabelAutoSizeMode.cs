// Stand-in for DevExpress DevExpress.XtraEditors.LabelAutoSizeMode, written from this project's callers.
namespace DevExpress.XtraEditors
{
    public enum LabelAutoSizeMode { Default, None, Horizontal, Vertical }
}
