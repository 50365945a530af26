// Stand-in for DevExpress DevExpress.XtraBars.BarStaticItem, written from this project's callers.
using System.Drawing;

namespace DevExpress.XtraBars
{
    /// <summary>A text shown in a bar (a status line).</summary>
    public class BarStaticItem : BarItem
    {
        public StringAlignment TextAlignment { get; set; }
        public bool AutoSize { get; set; } = true;
        public int Width { get; set; }
    }
}
