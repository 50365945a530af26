// Stand-in for DevExpress DevExpress.XtraGrid.ControlNavigator, written from this project's callers.
namespace DevExpress.XtraGrid
{
    public class ControlNavigator
    {
        public System.Windows.Forms.Padding Margin { get; set; }
        public bool Visible { get; set; }
    }
}
