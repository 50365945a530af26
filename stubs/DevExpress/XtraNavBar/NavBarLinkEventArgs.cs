// Stand-in for DevExpress DevExpress.XtraNavBar.NavBarLinkEventArgs, written from this project's callers.
using System;

namespace DevExpress.XtraNavBar
{
    public class NavBarLinkEventArgs : EventArgs
    {
        public NavBarLinkEventArgs(NavBarItemLink link) { Link = link; }
        public NavBarItemLink Link { get; private set; }
    }
}
