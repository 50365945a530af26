// Stand-in for DevExpress DevExpress.Utils.ToolTipItem, written from this project's callers.
using System.Drawing;

namespace DevExpress.Utils
{
    public class ToolTipItem : BaseToolTipItem
    {
        public string Text { get; set; } = "";
        public int LeftIndent { get; set; }
        public Image Image { get; set; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        internal override string Line { get { return Text ?? ""; } }
    }
}
