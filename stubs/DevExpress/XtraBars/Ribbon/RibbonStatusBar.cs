// Stand-in for DevExpress DevExpress.XtraBars.Ribbon.RibbonStatusBar, written from this project's callers.
using System;
using System.Windows.Forms;

namespace DevExpress.XtraBars.Ribbon
{
    /// <summary>A status bar under a ribbon form: its item links shown in a StatusStrip.</summary>
    public class RibbonStatusBar : Control
    {
        readonly BarItemLinkCollection itemLinks = new BarItemLinkCollection();
        readonly StatusStrip strip = new StatusStrip { Dock = DockStyle.Fill, SizingGrip = false };
        RibbonControl ribbon;

        public RibbonStatusBar()
        {
            Controls.Add(strip);
            Dock = DockStyle.Bottom;
            Height = 24;
            itemLinks.Changed += (s, e) => Build();
        }

        public BarItemLinkCollection ItemLinks { get { return itemLinks; } }

        public RibbonControl Ribbon { get { return ribbon; } set { ribbon = value; Build(); } }

        void Build()
        {
            strip.Items.Clear();
            BarRenderer.Fill(strip.Items, itemLinks, ribbon != null ? ribbon.Images : null, null, false, false);
            foreach (BarItemLink link in itemLinks)
                if (link.Item.Alignment == BarItemLinkAlignment.Right)
                    foreach (ToolStripItem ts in strip.Items) if (ts.Tag == link) ts.Alignment = ToolStripItemAlignment.Right;
        }
    }
}
