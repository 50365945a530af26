// Stand-in for DevExpress DevExpress.XtraEditors.PopupContainerControl, written from this project's callers.
using System.Windows.Forms;

namespace DevExpress.XtraEditors
{
    /// <summary>A panel whose controls a PopupContainerEdit shows in its drop-down; hidden on its form.</summary>
    public class PopupContainerControl : Panel, System.ComponentModel.ISupportInitialize
    {
        public PopupContainerControl() { Visible = false; }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
