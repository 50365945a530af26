// Stand-in for DevExpress DevExpress.XtraEditors.SplitContainerControl, written from this project's callers.
using System.Windows.Forms;

namespace DevExpress.XtraEditors
{
    /// <summary>Two panels with a splitter between them (a WinForms SplitContainer).</summary>
    public class SplitContainerControl : SplitContainer
    {
        /// <summary>Whether the panels sit side by side (true) or one above the other.</summary>
        public bool Horizontal
        {
            get { return Orientation == Orientation.Vertical; }
            set { Orientation = value ? Orientation.Vertical : Orientation.Horizontal; }
        }

        public int SplitterPosition
        {
            get { return SplitterDistance; }
            set { if (value > 0) try { SplitterDistance = value; } catch (System.InvalidOperationException) { } }
        }
    }
}
