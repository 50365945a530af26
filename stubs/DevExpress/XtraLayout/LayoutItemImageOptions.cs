// Stand-in for DevExpress DevExpress.XtraLayout.LayoutItemImageOptions, written from this project's callers.
namespace DevExpress.XtraLayout
{
    public class LayoutItemImageOptions
    {
        public System.Drawing.Image Image { get; set; }
    }
}
