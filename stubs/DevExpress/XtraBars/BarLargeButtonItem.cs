// Stand-in for DevExpress DevExpress.XtraBars.BarLargeButtonItem, written from this project's callers.
namespace DevExpress.XtraBars
{
    public class BarLargeButtonItem : BarButtonItem
    {
        public int LargeImageIndexHot { get; set; } = -1;

    }
}
