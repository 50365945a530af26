// Stand-in for DevExpress DevExpress.XtraBars.BarManager, written from this project's callers.
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace DevExpress.XtraBars
{
    /// <summary>Owns a form's bar items and bars; shows each bar as a ToolStrip (MenuStrip for the main menu,
    /// StatusStrip for the status bar) in the dock control on its side, and raises ItemClick for clicked items.</summary>
    public class BarManager : Component, ISupportInitialize
    {
        public XtraEditors.Repository.RepositoryItemCollection RepositoryItems { get; } = new XtraEditors.Repository.RepositoryItemCollection();

        readonly BarItems items;
        readonly Bars bars;
        readonly BarDockControls dockControls = new BarDockControls();
        int initializing;
        Control form;

        public BarManager() { items = new BarItems(this); bars = new Bars(this); }
        public BarManager(IContainer container) : this() { if (container != null) container.Add(this); }

        public BarItems Items { get { return items; } }
        public Bars Bars { get { return bars; } }
        public BarDockControls DockControls { get { return dockControls; } }
        public Control Form { get { return form; } set { form = value; Build(); } }
        public int MaxItemId { get; set; }
        public Bar MainMenu { get; set; }
        public Bar StatusBar { get; set; }
        public object Images { get; set; }
        public object LargeImages { get; set; }
        public BarManagerCategoryCollection Categories { get; } = new BarManagerCategoryCollection();
        public bool AllowQuickCustomization { get; set; } = true;

        public event ItemClickEventHandler ItemClick;

        internal void RaiseItemClick(ItemClickEventArgs e) { ItemClick?.Invoke(this, e); }

        BarDockControl DockFor(BarDockStyle style)
        {
            var dock = style == BarDockStyle.Bottom ? DockStyle.Bottom : style == BarDockStyle.Left ? DockStyle.Left : style == BarDockStyle.Right ? DockStyle.Right : DockStyle.Top;
            foreach (var d in dockControls) if (d.Dock == dock) return d;
            return null;
        }

        /// <summary>Shows the bars again in their dock controls.</summary>
        internal void Build()
        {
            if (initializing > 0) return;
            foreach (var d in dockControls)
            {
                foreach (Control c in d.Controls) c.Dispose();
                d.Controls.Clear();
            }
            for (int i = bars.Count - 1; i >= 0; i--)
            {
                var bar = bars[i];
                var dock = DockFor(bar.DockStyle);
                if (dock == null || !bar.Visible) continue;
                ToolStrip strip = bar == MainMenu ? new MenuStrip() : bar == StatusBar ? new StatusStrip() : new ToolStrip();
                strip.Dock = dock.Dock == DockStyle.Left || dock.Dock == DockStyle.Right ? DockStyle.Left : DockStyle.Top;
                strip.GripStyle = ToolStripGripStyle.Hidden;
                BarRenderer.Fill(strip.Items, bar.ItemLinks, Images, LargeImages, false, false);
                foreach (BarItemLink link in bar.ItemLinks)
                    if (link.Item.Alignment == BarItemLinkAlignment.Right)
                        foreach (ToolStripItem ts in strip.Items) if (ts.Tag == link) ts.Alignment = ToolStripItemAlignment.Right;
                dock.Controls.Add(strip);
            }
            foreach (var d in dockControls) d.Fit();
        }

        public void BeginInit() { initializing++; }

        public void EndInit()
        {
            if (initializing > 0) initializing--;
            Build();
        }
        public DevExpress.Utils.DefaultBoolean TransparentEditorsMode { get; set; } = DevExpress.Utils.DefaultBoolean.Default;
        public bool UseAltKeyForMenu { get; set; } = true;
        public bool UseF10KeyForMenu { get; set; } = true;

    }
}
