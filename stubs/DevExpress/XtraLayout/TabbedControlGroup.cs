// Stand-in for DevExpress DevExpress.XtraLayout.TabbedControlGroup, written from this project's callers.
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.XtraLayout
{
    /// <summary>Layout groups shown as tabs: a strip of buttons above, the items of the selected group below.</summary>
    public class TabbedControlGroup : BaseLayoutItem
    {
        readonly TabbedGroupPages pages;
        ToolStrip strip;
        LayoutControlGroup selected;

        public TabbedControlGroup() { pages = new TabbedGroupPages(this); TextVisible = false; }

        public TabbedGroupPages TabPages { get { return pages; } }

        public LayoutControlGroup SelectedTabPage
        {
            get { return selected ?? (pages.Count > 0 ? pages[0] : null); }
            set { selected = value; Relayout(); }
        }

        public int SelectedTabPageIndex
        {
            get { return pages.IndexOf(SelectedTabPage); }
            set { if (value >= 0 && value < pages.Count) SelectedTabPage = pages[value]; }
        }

        internal override void Arrange(LayoutControl owner, Rectangle bounds, bool visible)
        {
            if (strip == null)
            {
                strip = new ToolStrip { Dock = DockStyle.None, GripStyle = ToolStripGripStyle.Hidden, RenderMode = ToolStripRenderMode.System };
                owner.Controls.Add(strip);
            }
            strip.Items.Clear();
            var current = SelectedTabPage;
            foreach (var page in pages)
            {
                var p = page;
                var b = new ToolStripButton(p.Text) { Checked = p == current };
                b.Click += (s, e) => SelectedTabPage = p;
                strip.Items.Add(b);
            }
            strip.Visible = visible;
            strip.Bounds = new Rectangle(bounds.X, bounds.Y, bounds.Width, 25);
            var content = new Rectangle(bounds.X, bounds.Y + 27, bounds.Width, System.Math.Max(0, bounds.Height - 27));
            foreach (var page in pages) page.ArrangeItems(owner, content, visible && page == current);
        }
    }
}
