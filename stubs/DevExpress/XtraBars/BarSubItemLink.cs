// Stand-in for DevExpress DevExpress.XtraBars.BarSubItemLink, written from this project's callers.
namespace DevExpress.XtraBars
{
    /// <summary>The link made for a BarSubItem.</summary>
    public class BarSubItemLink : BarItemLink
    {
        public BarSubItemLink(BarItem item) : base(item) { }
    }
}
