// Stand-in for DevExpress DevExpress.XtraBars.BarSubItem, written from this project's callers.
namespace DevExpress.XtraBars
{
    /// <summary>An item that opens a menu of other items.</summary>
    public class BarSubItem : BarItem
    {
        readonly BarItemLinkCollection itemLinks = new BarItemLinkCollection();
        readonly LinksInfo linksPersistInfo;

        public BarSubItem()
        {
            linksPersistInfo = new LinksInfo(itemLinks);
            itemLinks.Changed += (s, e) => OnChanged();
        }

        public BarSubItem(BarManager manager, string caption) : this() { Manager = manager; Caption = caption; if (manager != null) manager.Items.Add(this); }

        public BarItemLinkCollection ItemLinks { get { return itemLinks; } }
        public LinksInfo LinksPersistInfo { get { return linksPersistInfo; } }
        public MenuDrawMode MenuDrawMode { get; set; }

        public BarItemLink AddItem(BarItem item) { return itemLinks.Add(item); }

        public void AddItems(BarItem[] items) { itemLinks.AddRange(items); }
        public bool ShowMenuCaption { get; set; }

    }
}
