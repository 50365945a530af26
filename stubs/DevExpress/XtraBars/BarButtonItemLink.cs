// Stand-in for DevExpress DevExpress.XtraBars.BarButtonItemLink, written from this project's callers.
namespace DevExpress.XtraBars
{
    /// <summary>The link made for a BarButtonItem.</summary>
    public class BarButtonItemLink : BarItemLink
    {
        public BarButtonItemLink(BarItem item) : base(item) { }
    }
}
