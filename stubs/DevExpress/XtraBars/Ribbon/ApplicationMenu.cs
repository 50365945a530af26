// Stand-in for DevExpress DevExpress.XtraBars.Ribbon.ApplicationMenu, written from this project's callers.
using System.ComponentModel;

namespace DevExpress.XtraBars.Ribbon
{
    /// <summary>The menu of a ribbon's application button.</summary>
    public class ApplicationMenu : PopupMenu
    {
        public ApplicationMenu() { }
        public ApplicationMenu(IContainer container) : base(container) { }
    }
}
