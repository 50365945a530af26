// Stand-in for DevExpress DevExpress.XtraLayout.TextAlignModeItem, written from this project's callers.
namespace DevExpress.XtraLayout
{
    public enum TextAlignModeItem { UseParentOptions, AutoSize, CustomSize }
}
