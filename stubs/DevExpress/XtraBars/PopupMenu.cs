// Stand-in for DevExpress DevExpress.XtraBars.PopupMenu, written from this project's callers.
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.XtraBars
{
    /// <summary>A context menu of bar items, shown as a ContextMenuStrip.</summary>
    public class PopupMenu : Component, ISupportInitialize
    {
        readonly BarItemLinkCollection itemLinks = new BarItemLinkCollection();
        readonly LinksInfo linksPersistInfo;

        public PopupMenu() { linksPersistInfo = new LinksInfo(itemLinks); }
        public PopupMenu(IContainer container) : this() { if (container != null) container.Add(this); }
        public PopupMenu(BarManager manager) : this() { Manager = manager; }

        public BarManager Manager { get; set; }
        public Ribbon.RibbonControl Ribbon { get; set; }
        public string Name { get; set; }
        public MenuDrawMode MenuDrawMode { get; set; }
        public BarItemLinkCollection ItemLinks { get { return itemLinks; } }
        public LinksInfo LinksPersistInfo { get { return linksPersistInfo; } }

        public BarItemLink AddItem(BarItem item) { return itemLinks.Add(item); }
        public void AddItems(BarItem[] items) { itemLinks.AddRange(items); }

        /// <summary>Shows the menu at a screen point.</summary>
        internal void ShowPopup(Point screenPoint)
        {
            var menu = new ContextMenuStrip();
            BarRenderer.Fill(menu.Items, itemLinks, Manager != null ? Manager.Images : Ribbon != null ? Ribbon.Images : null, null, true, false);
            menu.Closed += (s, e) => menu.BeginInvoke((MethodInvoker)menu.Dispose);
            menu.Show(screenPoint);
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
