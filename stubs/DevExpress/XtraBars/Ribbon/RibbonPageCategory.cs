// Stand-in for DevExpress DevExpress.XtraBars.Ribbon.RibbonPageCategory, written from this project's callers.
using System.ComponentModel;
using System.Drawing;

namespace DevExpress.XtraBars.Ribbon
{
    /// <summary>A coloured set of ribbon pages; its pages show after the ribbon's own.</summary>
    public class RibbonPageCategory : Component
    {
        readonly RibbonPageCollection pages;
        RibbonControl ribbon;
        bool visible = true;

        public RibbonPageCategory() { pages = new RibbonPageCollection(this); }

        internal RibbonControl Ribbon
        {
            get { return ribbon; }
            set { ribbon = value; foreach (var p in pages) p.Ribbon = value; }
        }

        public RibbonPageCollection Pages { get { return pages; } }
        public string Name { get; set; }
        public string Text { get; set; }
        public Color Color { get; set; }
        public bool Visible { get { return visible; } set { visible = value; if (ribbon != null) ribbon.Build(); } }
    }
}
