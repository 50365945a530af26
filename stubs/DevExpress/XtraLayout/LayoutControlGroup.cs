// Stand-in for DevExpress DevExpress.XtraLayout.LayoutControlGroup, written from this project's callers.
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.XtraLayout
{
    /// <summary>A group of layout items; with GroupBordersVisible it shows a frame with its caption.</summary>
    public class LayoutControlGroup : BaseLayoutItem
    {
        readonly LayoutGroupItemCollection items;
        GroupBox frame;

        public LayoutControlGroup()
        {
            items = new LayoutGroupItemCollection(this);
            Padding = new Utils.Padding(0);
        }

        /// <summary>Set on the root group of a LayoutControl.</summary>
        internal LayoutControl RootOwner { get; set; }

        /// <summary>Set on a group that is a tab of a TabbedControlGroup.</summary>
        internal TabbedControlGroup TabOwner { get; set; }

        internal override LayoutControl Owner { get { return RootOwner ?? (TabOwner != null ? TabOwner.Owner : base.Owner); } }

        public LayoutGroupItemCollection Items { get { return items; } }

        public bool GroupBordersVisible { get; set; } = true;
        public DevExpress.Utils.DefaultBoolean EnableIndentsWithoutBorders { get; set; } = DevExpress.Utils.DefaultBoolean.Default;
        public bool ExpandButtonVisible { get; set; }
        public bool Enabled { get; set; } = true;

        public LayoutControlItem AddItem()
        {
            return AddItem(new LayoutControlItem());
        }

        public LayoutControlItem AddItem(BaseLayoutItem item)
        {
            items.Add(item);
            return item as LayoutControlItem;
        }

        public LayoutControlItem AddItem(string text, Control control)
        {
            var item = new LayoutControlItem { Text = text, Control = control };
            if (Owner != null && control != null && control.Parent != Owner) Owner.Controls.Add(control);
            items.Add(item);
            return item;
        }

        internal override void Arrange(LayoutControl owner, Rectangle bounds, bool visible)
        {
            bool border = GroupBordersVisible && RootOwner == null;
            if (border && frame == null)
            {
                frame = new GroupBox();
                owner.Controls.Add(frame);
                frame.SendToBack();
            }
            if (frame != null)
            {
                frame.Visible = visible && border;
                frame.Text = TextVisible ? Text : "";
                frame.Bounds = bounds;
            }
            var content = bounds;
            if (border) content = new Rectangle(bounds.X + 6, bounds.Y + 20, bounds.Width - 12, bounds.Height - 26);
            content = new Rectangle(content.X + Padding.Left, content.Y + Padding.Top, content.Width - Padding.Left - Padding.Right, content.Height - Padding.Top - Padding.Bottom);
            ArrangeItems(owner, content, visible);
        }

        /// <summary>Places the items, whose Locations are relative to this group's content, scaled from
        /// the content size the items were designed for to the given one.</summary>
        internal void ArrangeItems(LayoutControl owner, Rectangle content, bool visible)
        {
            int designW = 0, designH = 0;
            foreach (var item in items)
            {
                if (item.Location.X + item.Size.Width > designW) designW = item.Location.X + item.Size.Width;
                if (item.Location.Y + item.Size.Height > designH) designH = item.Location.Y + item.Size.Height;
            }
            double sx = designW > 0 && content.Width > 0 ? (double)content.Width / designW : 1;
            double sy = designH > 0 && content.Height > designH ? (double)content.Height / designH : 1;
            foreach (var item in items)
            {
                var r = new Rectangle(
                    content.X + (int)(item.Location.X * sx), content.Y + (int)(item.Location.Y * sy),
                    (int)(item.Size.Width * sx), (int)(item.Size.Height * sy));
                item.Arrange(owner, r, visible && item.Visible);
            }
        }

        public DevExpress.Utils.AppearanceObject AppearanceGroup { get; } = new DevExpress.Utils.AppearanceObject();
        public OptionsItemText OptionsItemText { get; } = new OptionsItemText();

    }
}
