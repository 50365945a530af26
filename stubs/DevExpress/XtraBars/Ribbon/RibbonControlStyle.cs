// Stand-in for DevExpress DevExpress.XtraBars.Ribbon.RibbonControlStyle, written from this project's callers.
namespace DevExpress.XtraBars.Ribbon
{
    public enum RibbonControlStyle { Default, Office2010 }
}
