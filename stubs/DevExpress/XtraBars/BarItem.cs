// Stand-in for DevExpress DevExpress.XtraBars.BarItem, written from this project's callers.
using System;
using System.ComponentModel;
using System.Drawing;
using DevExpress.XtraBars.Ribbon;

namespace DevExpress.XtraBars
{
    /// <summary>A command of a bar, menu or ribbon. The ToolStrip items that show it raise ItemClick when clicked.</summary>
    public class BarItem : Component
    {
        public BarItemAppearances ItemAppearance { get; } = new BarItemAppearances();

        string caption = "";
        bool enabled = true;
        BarItemVisibility visibility = BarItemVisibility.Always;
        readonly BarItemImageOptions imageOptions = new BarItemImageOptions();

        public BarItem()
        {
            imageOptions.Changed = OnChanged;
        }

        /// <summary>Raised when something the shown item reflects changes.</summary>
        internal event EventHandler Changed;

        protected void OnChanged() { Changed?.Invoke(this, EventArgs.Empty); }

        public string Caption { get { return caption; } set { caption = value ?? ""; OnChanged(); } }
        public string Name { get; set; }
        public int Id { get; set; }
        public object Tag { get; set; }
        public string Hint { get; set; }
        public string Description { get; set; }
        public bool Enabled { get { return enabled; } set { enabled = value; OnChanged(); } }
        public bool Visible { get { return Shown; } set { Visibility = value ? BarItemVisibility.Always : BarItemVisibility.Never; } }
        public BarItemVisibility Visibility { get { return visibility; } set { visibility = value; OnChanged(); } }
        public BarItemImageOptions ImageOptions { get { return imageOptions; } }
        public Image Glyph { get { return imageOptions.Image; } set { imageOptions.Image = value; } }
        public Image LargeGlyph { get { return imageOptions.LargeImage; } set { imageOptions.LargeImage = value; } }
        public int ImageIndex { get { return imageOptions.ImageIndex; } set { imageOptions.ImageIndex = value; } }
        public int LargeImageIndex { get { return imageOptions.LargeImageIndex; } set { imageOptions.LargeImageIndex = value; } }
        public RibbonItemStyles RibbonStyle { get; set; }
        public BarItemPaintStyle PaintStyle { get; set; }
        public BarItemLinkAlignment Alignment { get; set; }
        public BarManager Manager { get; set; }
        public DevExpress.Utils.SuperToolTip SuperTip { get; set; }
        public BarManagerCategory Category { get; set; }
        public System.Guid CategoryGuid { get; set; }

        public event ItemClickEventHandler ItemClick;

        /// <summary>Raises ItemClick on the item, then on its manager or ribbon.</summary>
        public void PerformClick() { PerformClick(null); }

        internal void PerformClick(BarItemLink link)
        {
            if (!enabled) return;
            var e = new ItemClickEventArgs(this, link);
            OnClick(e);
            ItemClick?.Invoke(this, e);
            if (Manager != null && !(Manager is RibbonBarManager)) Manager.RaiseItemClick(e);
            if (Ribbon != null) Ribbon.RaiseItemClick(e);
        }

        protected virtual void OnClick(ItemClickEventArgs e) { }

        /// <summary>The ribbon whose Items hold this item.</summary>
        internal RibbonControl Ribbon { get; set; }

        internal bool Shown { get { return visibility == BarItemVisibility.Always; } }

        public bool AllowRightClickInMenu { get; set; } = true;

        /// <summary>The links that show this item in the owner's groups, bars and menus.</summary>
        public System.Collections.Generic.List<BarItemLink> Links
        {
            get
            {
                var list = new System.Collections.Generic.List<BarItemLink>();
                if (Ribbon != null)
                    foreach (var page in Ribbon.Pages) foreach (var g in page.Groups) foreach (BarItemLink l in g.ItemLinks) if (l.Item == this) list.Add(l);
                if (Manager != null)
                    foreach (var bar in Manager.Bars) foreach (BarItemLink l in bar.ItemLinks) if (l.Item == this) list.Add(l);
                return list;
            }
        }

    }
}
