// Stand-in for DevExpress DevExpress.XtraLayout.SimpleSeparator, written from this project's callers.
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.XtraLayout
{
    /// <summary>A line between layout cells.</summary>
    public class SimpleSeparator : BaseLayoutItem
    {
        Label line;

        public SimpleSeparator() { TextVisible = false; }

        internal override void Arrange(LayoutControl owner, Rectangle bounds, bool visible)
        {
            if (line == null)
            {
                line = new Label { BorderStyle = BorderStyle.Fixed3D, AutoSize = false };
                owner.Controls.Add(line);
            }
            line.Visible = visible;
            line.Bounds = bounds.Width >= bounds.Height
                ? new Rectangle(bounds.X, bounds.Y + bounds.Height / 2, bounds.Width, 2)
                : new Rectangle(bounds.X + bounds.Width / 2, bounds.Y, 2, bounds.Height);
        }
    }
}
