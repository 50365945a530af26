// Part of the DevExpress stand-in: shows bar item links as WinForms ToolStrip items. Clicking one
// raises the item's ItemClick; later changes of the item (caption, enabled, visibility, check) show.
using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraBars.Ribbon;

namespace DevExpress.XtraBars
{
    internal static class BarRenderer
    {
        /// <summary>Adds a ToolStrip item for each link; menus (inMenu) get menu items.</summary>
        public static void Fill(ToolStripItemCollection target, BarItemLinkCollection links, object images, object largeImages, bool inMenu, bool large)
        {
            foreach (BarItemLink link in links)
            {
                if (link.Item == null) continue;
                if (link.BeginGroup && target.Count > 0) target.Add(new ToolStripSeparator());
                target.Add(Make(link, images, largeImages, inMenu, large));
            }
        }

        static ToolStripItem Make(BarItemLink link, object images, object largeImages, bool inMenu, bool large)
        {
            BarItem item = link.Item;
            ToolStripItem ts;
            var sub = item as BarSubItem;
            var edit = item as BarEditItem;
            if (sub != null)
            {
                ToolStripDropDownItem dd = inMenu ? (ToolStripDropDownItem)new ToolStripMenuItem() : new ToolStripDropDownButton();
                Fill(dd.DropDownItems, sub.ItemLinks, images, largeImages, true, false);
                ts = dd;
            }
            else if (edit != null) ts = MakeEditor(edit);
            else if (item is BarStaticItem) ts = new ToolStripLabel();
            else if (inMenu) ts = new ToolStripMenuItem();
            else ts = new ToolStripButton();
            bool bigItem = large && !inMenu && (item.RibbonStyle == RibbonItemStyles.Default || (item.RibbonStyle & RibbonItemStyles.Large) != 0);
            if (bigItem)
            {
                ts.TextImageRelation = TextImageRelation.ImageAboveText;
                ts.ImageScaling = ToolStripItemImageScaling.None;
            }
            else if (!inMenu) ts.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText;
            ts.Tag = link;
            if (!(ts is ToolStripDropDownItem) || item is BarButtonItem) ts.Click += (s, e) => item.PerformClick(link);
            EventHandler update = null;
            update = (s, e) =>
            {
                if (ts.IsDisposed) { item.Changed -= update; return; }
                Show(ts, link, images, largeImages, bigItem);
            };
            item.Changed += update;
            Show(ts, link, images, largeImages, bigItem);
            return ts;
        }

        static ToolStripItem MakeEditor(BarEditItem edit)
        {
            var box = new ToolStripTextBox { Width = edit.EditWidth > 0 ? edit.EditWidth : 100 };
            bool showing = false;
            box.TextChanged += (s, e) => { if (!showing) edit.EditValue = box.Text; };
            EventHandler update = null;
            update = (s, e) =>
            {
                if (box.IsDisposed) { edit.Changed -= update; return; }
                string t = edit.EditValue == null ? "" : Convert.ToString(edit.EditValue);
                if (box.Text != t) { showing = true; box.Text = t; showing = false; }
            };
            edit.Changed += update;
            update(null, EventArgs.Empty);
            return box;
        }

        static void Show(ToolStripItem ts, BarItemLink link, object images, object largeImages, bool big)
        {
            BarItem item = link.Item;
            if (!(ts is ToolStripTextBox))
            {
                ts.Text = link.Caption;
                ts.ToolTipText = item.SuperTip != null ? item.SuperTip.ToString() : string.IsNullOrEmpty(item.Hint) ? link.Caption : item.Hint;
                Image img = null;
                if (big) img = item.ImageOptions.LargeImage ?? ImageCollection.GetImage(largeImages, item.ImageOptions.LargeImageIndex);
                if (img == null) img = item.ImageOptions.Image ?? ImageCollection.GetImage(images, item.ImageOptions.ImageIndex);
                if (img == null && !big) img = item.ImageOptions.LargeImage;
                ts.Image = img;
            }
            ts.Enabled = item.Enabled;
            ts.Visible = item.Shown && link.Visible;
            var check = item as BarCheckItem;
            var button = item as BarButtonItem;
            bool on = check != null ? check.Checked : button != null && button.Down;
            if (ts is ToolStripButton) ((ToolStripButton)ts).Checked = on;
            if (ts is ToolStripMenuItem) ((ToolStripMenuItem)ts).Checked = on;
        }
    }
}
