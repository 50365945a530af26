// Stand-in for DevExpress DevExpress.XtraNavBar.NavPaneOptions, written from this project's callers.
namespace DevExpress.XtraNavBar
{
    public class NavPaneOptions
    {
        public int ExpandedWidth { get; set; }
        public NavPaneState NavPaneState { get; set; }
        public DevExpress.Utils.Controls.ExpandButtonMode ExpandButtonMode { get; set; }
    }
}
