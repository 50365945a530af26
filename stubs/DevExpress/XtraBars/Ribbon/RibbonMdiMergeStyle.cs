// Stand-in for DevExpress DevExpress.XtraBars.Ribbon.RibbonMdiMergeStyle, written from this project's callers.
namespace DevExpress.XtraBars.Ribbon
{
    public enum RibbonMdiMergeStyle { Default, Always, Never }
}
