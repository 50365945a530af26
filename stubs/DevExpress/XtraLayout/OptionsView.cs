// Stand-in for DevExpress DevExpress.XtraLayout.OptionsView, written from this project's callers.
using System.Drawing;

namespace DevExpress.XtraLayout
{
    /// <summary>Display settings of a LayoutControl that the designers set.</summary>
    public class OptionsView
    {
        public Color ItemBorderColor { get; set; }
        public bool UseDefaultDragAndDropRendering { get; set; }
    }
}
