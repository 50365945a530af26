// Stand-in for DevExpress DevExpress.XtraLayout.Utils.LayoutVisibility, written from this project's callers.
namespace DevExpress.XtraLayout.Utils
{
    public enum LayoutVisibility { Always, Never, OnlyInCustomization }
}
