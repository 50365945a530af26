// Stand-in for DevExpress DevExpress.XtraBars.Ribbon.RibbonPageCategoryAlignment, written from this project's callers.
namespace DevExpress.XtraBars.Ribbon
{
    public enum RibbonPageCategoryAlignment { Default, Left, Right }
}
