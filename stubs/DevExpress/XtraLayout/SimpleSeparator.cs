// Stand-in for DevExpress DevExpress.XtraLayout.SimpleSeparator, written from this project's callers.
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.XtraLayout
{
    /// <summary>A layout cell drawn as a thin line between other cells.</summary>
    public class SimpleSeparator : BaseLayoutItem
    {
        Label line;

        public SimpleSeparator() { TextVisible = false; }

        internal override void Arrange(LayoutControl owner, Rectangle bounds, bool visible)
        {
            if (line == null)
            {
                line = new Label { AutoSize = false, BorderStyle = BorderStyle.Fixed3D };
                owner.Controls.Add(line);
            }
            line.Visible = visible;
            if (!visible) return;
            bool horizontal = bounds.Width >= bounds.Height;
            line.Bounds = horizontal
                ? new Rectangle(bounds.X, bounds.Y + bounds.Height / 2 - 1, bounds.Width, 2)
                : new Rectangle(bounds.X + bounds.Width / 2 - 1, bounds.Y, 2, bounds.Height);
        }
    }
}
