// Stand-in for DevExpress DevExpress.XtraTab.TabPageChangingEventArgs, written from this project's callers.
using System;

namespace DevExpress.XtraTab
{
    public class TabPageChangingEventArgs : TabPageChangedEventArgs
    {
        public TabPageChangingEventArgs(XtraTabPage prevPage, XtraTabPage page) : base(prevPage, page) { }
        public bool Cancel { get; set; }
    }
}
