// Stand-in for DevExpress DevExpress.XtraBars.Ribbon.RibbonMergeEventArgs, written from this project's callers.
using System;

namespace DevExpress.XtraBars.Ribbon
{
    public class RibbonMergeEventArgs : EventArgs
    {
    }
}
