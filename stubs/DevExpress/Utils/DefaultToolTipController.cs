// Stand-in for DevExpress DevExpress.Utils.DefaultToolTipController, written from this project's callers.
using System.ComponentModel;
using System.Windows.Forms;

namespace DevExpress.Utils
{
    /// <summary>A component holding the tooltip controller controls take (DefaultController).</summary>
    public class DefaultToolTipController : Component
    {
        public DefaultToolTipController() { }
        public DefaultToolTipController(IContainer container) { if (container != null) container.Add(this); }

        public ToolTipController DefaultController { get; } = new ToolTipController();

        public void SetAllowHtmlText(Control control, DefaultBoolean value) { }
    }
}
