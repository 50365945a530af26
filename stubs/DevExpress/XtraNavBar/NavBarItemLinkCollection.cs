// Stand-in for DevExpress DevExpress.XtraNavBar.NavBarItemLinkCollection, written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraNavBar
{
    public class NavBarItemLinkCollection : Collection<NavBarItemLink>
    {
        readonly NavBarGroup group;
        internal NavBarItemLinkCollection(NavBarGroup group) { this.group = group; }

        public void AddRange(NavBarItemLink[] links)
        {
            foreach (var l in links) Add(l);
        }

        public NavBarItemLink Add(NavBarItem item)
        {
            var link = new NavBarItemLink(item);
            Add(link);
            return link;
        }

        protected override void InsertItem(int index, NavBarItemLink item) { base.InsertItem(index, item); item.Group = group; group.Refresh(); }
        protected override void RemoveItem(int index) { var l = this[index]; if (l.Item != null) l.Item.Links.Remove(l); base.RemoveItem(index); group.Refresh(); }
        protected override void ClearItems() { foreach (var l in this) if (l.Item != null) l.Item.Links.Remove(l); base.ClearItems(); group.Refresh(); }
    }
}
