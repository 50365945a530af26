// Stand-in for DevExpress DevExpress.XtraNavBar.NavBarItem, written from this project's callers.
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;

namespace DevExpress.XtraNavBar
{
    /// <summary>An entry of a navigation bar; each group that lists it holds a link to it.</summary>
    public class NavBarItem : Component
    {
        string caption = "";

        public NavBarItem() { }
        public NavBarItem(string caption) { this.caption = caption; }

        internal NavBarControl NavBar { get; set; }

        public string Caption { get { return caption; } set { caption = value ?? ""; if (NavBar != null) NavBar.Build(); } }
        public string Hint { get; set; }
        public string Name { get; set; }
        public object Tag { get; set; }
        public Image LargeImage { get; set; }
        public Image SmallImage { get; set; }
        public NavBarImageOptions ImageOptions { get; } = new NavBarImageOptions();

        /// <summary>The links that show this item, in the groups that hold it.</summary>
        public List<NavBarItemLink> Links { get; } = new List<NavBarItemLink>();

        public event NavBarLinkEventHandler LinkClicked;

        internal void RaiseLinkClicked(NavBarItemLink link) { LinkClicked?.Invoke(this, new NavBarLinkEventArgs(link)); }
    }
}
