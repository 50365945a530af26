// Stand-in for DevExpress DevExpress.XtraBars.Ribbon.RibbonForm, written from this project's callers.
using DevExpress.XtraEditors;

namespace DevExpress.XtraBars.Ribbon
{
    /// <summary>A form with a ribbon (a RibbonControl docked at its top) and a status bar.</summary>
    public class RibbonForm : XtraForm
    {
        public RibbonControl Ribbon { get; set; }
        public RibbonStatusBar StatusBar { get; set; }
    }
}
