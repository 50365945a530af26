// Stand-in for DevExpress DevExpress.XtraBars.Ribbon.RibbonPageGroup, written from this project's callers.
using System.ComponentModel;

namespace DevExpress.XtraBars.Ribbon
{
    /// <summary>A captioned group of item links on a ribbon page.</summary>
    public class RibbonPageGroup : Component
    {
        readonly BarItemLinkCollection itemLinks = new BarItemLinkCollection();
        string text = "";
        bool visible = true;

        public RibbonPageGroup() { itemLinks.Changed += (s, e) => Refresh(); }
        public RibbonPageGroup(string text) : this() { this.text = text; }

        internal RibbonPage Page { get; set; }
        internal void Refresh() { if (Page != null) Page.Refresh(); }
        /// <summary>The ribbon of the group's page; null while the group stands on none.</summary>
        public RibbonControl Ribbon { get { return Page != null ? Page.Ribbon : null; } }

        public BarItemLinkCollection ItemLinks { get { return itemLinks; } }
        public string Name { get; set; }
        public string Text { get { return text; } set { text = value ?? ""; Refresh(); } }
        public bool Visible { get { return visible; } set { visible = value; Refresh(); } }
        public BarItemVisibility Visibility
        {
            get { return visible ? BarItemVisibility.Always : BarItemVisibility.Never; }
            set { Visible = value == BarItemVisibility.Always; }
        }
        public bool AllowTextClipping { get; set; } = true;
        public object Tag { get; set; }
    }
}
