// Stand-in for DevExpress DevExpress.Utils.ToolTipController, written from this project's callers.
using System.ComponentModel;

namespace DevExpress.Utils
{
    /// <summary>Tooltip settings shared by controls (the stand-in shows WinForms tooltips).</summary>
    public class ToolTipController : Component
    {
        public ToolTipController() { }
        public ToolTipController(IContainer container) { if (container != null) container.Add(this); }
    }
}
