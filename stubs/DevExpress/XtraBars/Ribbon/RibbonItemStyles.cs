// Stand-in for DevExpress DevExpress.XtraBars.Ribbon.RibbonItemStyles, written from this project's callers.
namespace DevExpress.XtraBars.Ribbon
{
    [System.Flags]
    public enum RibbonItemStyles { Default = 0, Large = 1, SmallWithText = 2, SmallWithoutText = 4, All = 7 }
}
