// Stand-in for DevExpress DevExpress.XtraTab.TabPageChangedEventArgs, written from this project's callers.
using System;

namespace DevExpress.XtraTab
{
    public class TabPageChangedEventArgs : EventArgs
    {
        public TabPageChangedEventArgs(XtraTabPage prevPage, XtraTabPage page) { Page = page; }
        public XtraTabPage Page { get; private set; }
    }
}
