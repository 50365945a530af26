// Stand-in for DevExpress DevExpress.XtraBars.BarDockControl, written from this project's callers.
using System.Windows.Forms;

namespace DevExpress.XtraBars
{
    /// <summary>The strip along a form's side that holds the bars docked there.</summary>
    public class BarDockControl : Control
    {
        public BarManager Manager { get; set; }

        /// <summary>Fits the height (or width) to the ToolStrips inside.</summary>
        internal void Fit()
        {
            int size = 0;
            foreach (Control c in Controls) if (c.Visible) size += Dock == DockStyle.Left || Dock == DockStyle.Right ? c.Width : c.Height;
            if (Dock == DockStyle.Left || Dock == DockStyle.Right) Width = size; else Height = size;
        }
    }
}
