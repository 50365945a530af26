// Stand-in for DevExpress DevExpress.XtraBars.Ribbon.RibbonPageChangingEventArgs, written from this project's callers.
using System.ComponentModel;

namespace DevExpress.XtraBars.Ribbon
{
    public class RibbonPageChangingEventArgs : CancelEventArgs
    {
        public RibbonPageChangingEventArgs(RibbonPage page) { Page = page; }
        public RibbonPage Page { get; private set; }
    }
}
