// Stand-in for DevExpress DevExpress.XtraBars.Bar, written from this project's callers.
using System.Drawing;

namespace DevExpress.XtraBars
{
    /// <summary>A toolbar, main menu or status bar of a BarManager; shown as a ToolStrip in the BarDockControl on its DockStyle side.</summary>
    public class Bar
    {
        readonly BarItemLinkCollection itemLinks = new BarItemLinkCollection();
        readonly LinksInfo linksPersistInfo;
        bool visible = true;

        public Bar()
        {
            linksPersistInfo = new LinksInfo(itemLinks);
            itemLinks.Changed += (s, e) => Refresh();
        }

        public Bar(BarManager manager) : this() { Manager = manager; }
        public Bar(BarManager manager, string name) : this() { Manager = manager; BarName = name; Text = name; if (manager != null) manager.Bars.Add(this); }

        internal void Refresh() { if (Manager != null) Manager.Build(); }

        public BarManager Manager { get; internal set; }
        public string BarName { get; set; }
        public string Text { get; set; }
        public int DockCol { get; set; }
        public int DockRow { get; set; }
        public BarDockStyle DockStyle { get; set; } = BarDockStyle.Top;
        public Point FloatLocation { get; set; }
        public int Offset { get; set; }
        public bool Visible { get { return visible; } set { visible = value; Refresh(); } }
        public BarOptions OptionsBar { get; } = new BarOptions();
        public BarItemLinkCollection ItemLinks { get { return itemLinks; } }
        public LinksInfo LinksPersistInfo { get { return linksPersistInfo; } }

        public BarItemLink AddItem(BarItem item) { return itemLinks.Add(item); }
        public void AddItems(BarItem[] items) { itemLinks.AddRange(items); }
        public BarCanDockStyle CanDockStyle { get; set; } = BarCanDockStyle.All;

    }
}
