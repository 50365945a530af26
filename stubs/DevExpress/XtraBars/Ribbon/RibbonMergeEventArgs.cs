// Stand-in for DevExpress DevExpress.XtraBars.Ribbon.RibbonMergeEventArgs, written from this project's callers.
using System;

namespace DevExpress.XtraBars.Ribbon
{
    public class RibbonMergeEventArgs : EventArgs
    {
        public RibbonMergeEventArgs(RibbonControl mergedChild) { MergedChild = mergedChild; }
        public RibbonControl MergedChild { get; private set; }
    }
}
