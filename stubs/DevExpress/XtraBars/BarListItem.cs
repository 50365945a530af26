// Stand-in for DevExpress DevExpress.XtraBars.BarListItem, written from this project's callers.
namespace DevExpress.XtraBars
{
    /// <summary>A bar item listing strings (shown as a sub-menu).</summary>
    public class BarListItem : BarSubItem
    {
        public System.Collections.Generic.List<string> Strings { get; } = new System.Collections.Generic.List<string>();
        public int ItemIndex { get; set; } = -1;
    }
}
