// Stand-in for DevExpress DevExpress.XtraEditors.ListBoxDrawItemEventArgs, written from this project's callers.
using System;

namespace DevExpress.XtraEditors
{
    public class ListBoxDrawItemEventArgs : EventArgs
    {
        public ListBoxDrawItemEventArgs(System.Drawing.Graphics graphics, System.Drawing.Rectangle bounds, int index, object item, DevExpress.Utils.AppearanceObject appearance)
        { Graphics = graphics; Bounds = bounds; Index = index; Item = item; Appearance = appearance; }
        public System.Drawing.Graphics Graphics { get; private set; }
        public System.Drawing.Rectangle Bounds { get; private set; }
        public int Index { get; private set; }
        public object Item { get; private set; }
        public DevExpress.Utils.AppearanceObject Appearance { get; private set; }
        public bool Handled { get; set; }
        public DevExpress.Utils.GraphicsCache Cache { get { return new DevExpress.Utils.GraphicsCache(Graphics); } }
    }
}
