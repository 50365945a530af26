// Stand-in for DevExpress DevExpress.XtraLayout.LayoutControlItem, written from this project's callers.
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.XtraLayout
{
    /// <summary>A layout cell holding one control, with its caption on the left.</summary>
    public class LayoutControlItem : BaseLayoutItem
    {
        Control control;
        Label caption;

        public LayoutControlItem() { }
        public LayoutControlItem(LayoutControl layoutControl, Control control)
        {
            Control = control;
            if (layoutControl != null)
            {
                if (control != null && control.Parent != layoutControl) layoutControl.Controls.Add(control);
                layoutControl.Root.AddItem(this);
            }
        }

        public Control Control { get { return control; } set { control = value; Relayout(); } }

        public ContentAlignment ControlAlignment { get; set; }

        public DevExpress.Utils.VertAlignment ContentVertAlignment { get; set; }

        internal override void Arrange(LayoutControl owner, Rectangle bounds, bool visible)
        {
            bool showText = visible && TextVisible && !string.IsNullOrEmpty(Text);
            if (showText && caption == null)
            {
                caption = new Label { AutoSize = false, TextAlign = ContentAlignment.MiddleLeft, BackColor = Color.Transparent };
                owner.Controls.Add(caption);
            }
            var inner = new Rectangle(bounds.X + Padding.Left, bounds.Y + Padding.Top, bounds.Width - Padding.Left - Padding.Right, bounds.Height - Padding.Top - Padding.Bottom);
            if (caption != null)
            {
                caption.Visible = showText;
                if (showText)
                {
                    caption.Text = Text;
                    AppearanceItemCaption.ApplyTo(caption);
                    if (TextLocation == DevExpress.Utils.Locations.Top)
                    {
                        int th = TextSize.Height > 0 ? TextSize.Height : caption.Font.Height + 2;
                        caption.Bounds = new Rectangle(inner.X, inner.Y, inner.Width, th);
                        inner = new Rectangle(inner.X, inner.Y + th + TextToControlDistance, inner.Width, Math.Max(0, inner.Height - th - TextToControlDistance));
                    }
                    else
                    {
                        int w = TextSize.Width > 0 ? TextSize.Width : TextRenderer.MeasureText(Text, caption.Font).Width;
                        caption.Bounds = new Rectangle(inner.X, inner.Y, w, Math.Min(inner.Height, Math.Max(20, caption.Font.Height + 4)));
                        inner = new Rectangle(inner.X + w + TextToControlDistance, inner.Y, Math.Max(0, inner.Width - w - TextToControlDistance), inner.Height);
                    }
                }
            }
            if (control == null) return;
            control.Visible = visible;
            if (!visible) return;
            int h = inner.Height;
            if (LayoutControl.KeepsHeight(control)) h = Math.Min(h, control.Height);
            control.Bounds = new Rectangle(inner.X, inner.Y, Math.Max(0, inner.Width), Math.Max(0, h));
        }

        static class Math
        {
            public static int Min(int a, int b) { return a < b ? a : b; }
            public static int Max(int a, int b) { return a > b ? a : b; }
        }

        public bool Enabled
        {
            get { return control == null || control.Enabled; }
            set { if (control != null) control.Enabled = value; }
        }



        public bool TrimClientAreaToControl { get; set; } = true;
        public bool FillControlToClientArea { get; set; } = true;
        public LayoutItemImageOptions ImageOptions { get; } = new LayoutItemImageOptions();

        /// <summary>The item's tool tip (not shown by this stand-in).</summary>
        public BaseLayoutItemOptionsToolTip OptionsToolTip { get; } = new BaseLayoutItemOptionsToolTip();


        /// <summary>Places this item beside another (left, right, above or below it) in that item's group.</summary>
        public void Move(BaseLayoutItem target, DevExpress.XtraLayout.Utils.InsertType insertType)
        {
            if (target == null || target.Parent == null) return;
            if (Parent != null && Parent != target.Parent) Parent.Items.Remove(this);
            if (Parent == null) target.Parent.Items.Add(this);
            var t = target.Location;
            switch (insertType)
            {
                case DevExpress.XtraLayout.Utils.InsertType.Left: Location = new Point(t.X - Width, t.Y); break;
                case DevExpress.XtraLayout.Utils.InsertType.Right: Location = new Point(t.X + target.Width, t.Y); break;
                case DevExpress.XtraLayout.Utils.InsertType.Top: Location = new Point(t.X, t.Y - Height); break;
                default: Location = new Point(t.X, t.Y + target.Height); break;
            }
        }

    }
}
