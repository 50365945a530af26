// Stand-in for DevExpress DevExpress.XtraNavBar.NavBarGroup, written from this project's callers.
using System.ComponentModel;

namespace DevExpress.XtraNavBar
{
    /// <summary>A captioned list of item links in a navigation bar.</summary>
    public class NavBarGroup : Component
    {
        readonly NavBarItemLinkCollection itemLinks;
        string caption = "";
        bool expanded;

        public NavBarGroup() { itemLinks = new NavBarItemLinkCollection(this); }
        public NavBarGroup(string caption) : this() { this.caption = caption; }

        internal NavBarControl NavBar { get; set; }
        internal void Refresh() { if (NavBar != null) NavBar.Build(); }

        public string Caption { get { return caption; } set { caption = value ?? ""; Refresh(); } }
        public string Name { get; set; }
        public string Hint { get; set; }
        public object Tag { get; set; }
        public bool Expanded { get { return expanded; } set { expanded = value; Refresh(); } }
        public NavBarGroupStyle GroupStyle { get; set; }
        public NavBarImageOptions ImageOptions { get; } = new NavBarImageOptions();
        public NavBarItemLinkCollection ItemLinks { get { return itemLinks; } }

        /// <summary>Adds a new item with a link to it in this group.</summary>
        public NavBarItemLink AddItem()
        {
            var item = new NavBarItem();
            if (NavBar != null) NavBar.Items.Add(item);
            return itemLinks.Add(item);
        }
    }
}
