// Stand-in for DevExpress DevExpress.XtraNavBar.NavBarItemLink, written from this project's callers.
namespace DevExpress.XtraNavBar
{
    public class NavBarItemLink
    {
        public NavBarItemLink(NavBarItem item)
        {
            Item = item;
            if (item != null) item.Links.Add(this);
        }

        public NavBarItem Item { get; private set; }
        public NavBarGroup Group { get; internal set; }
        public string Caption { get { return Item == null ? "" : Item.Caption; } }

        /// <summary>Raises the item's LinkClicked for this link.</summary>
        public void PerformClick() { if (Item != null) Item.RaiseLinkClicked(this); }

    }
}
