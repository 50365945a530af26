// Stand-in for DevExpress DevExpress.XtraBars.Navigation.NavigationPageBase, written from this project's callers.
using System.Windows.Forms;

namespace DevExpress.XtraBars.Navigation
{
    /// <summary>A page of a TabPane or NavigationPane: a panel with a caption.</summary>
    public class NavigationPageBase : Panel
    {
        string caption = "";

        internal TabPane Owner { get; set; }

        public string Caption { get { return caption; } set { caption = value ?? ""; if (Owner != null) Owner.Build(); } }
        public DevExpress.Utils.SuperToolTip SuperTip { get; set; }
        public DevExpress.Utils.AppearanceObject Appearance { get; } = new DevExpress.Utils.AppearanceObject();
    }
}
