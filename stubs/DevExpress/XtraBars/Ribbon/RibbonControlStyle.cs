// Stand-in for DevExpress DevExpress.XtraBars.Ribbon.RibbonControlStyle, written from this project's callers.
namespace DevExpress.XtraBars.Ribbon
{
    public enum RibbonControlStyle { Default, Office2007, Office2010, Office2013, MacOffice, Office2019, TabletOffice }
}
