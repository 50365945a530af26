// Stand-in for DevExpress DevExpress.XtraLayout.SimpleLabelItem, written from this project's callers.
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.XtraLayout
{
    /// <summary>A layout cell that shows its Text.</summary>
    public class SimpleLabelItem : BaseLayoutItem
    {
        Label label;

        internal override void Arrange(LayoutControl owner, Rectangle bounds, bool visible)
        {
            if (label == null)
            {
                label = new Label { AutoSize = false, TextAlign = ContentAlignment.MiddleLeft, BackColor = Color.Transparent };
                owner.Controls.Add(label);
            }
            label.Text = Text;
            AppearanceItemCaption.ApplyTo(label);
            label.Visible = visible && TextVisible;
            label.Bounds = bounds;
        }
    }
}
