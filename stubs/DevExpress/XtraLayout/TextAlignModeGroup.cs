// Stand-in for DevExpress DevExpress.XtraLayout.TextAlignModeGroup, written from this project's callers.
namespace DevExpress.XtraLayout
{
    public enum TextAlignModeGroup { UseParentOptions, AutoSize, CustomSize }
}
