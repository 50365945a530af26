// Stand-in for DevExpress DevExpress.XtraGrid.Views.Layout.LayoutViewCard, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Layout
{
    /// <summary>The layout of one card of a LayoutView.</summary>
    public class LayoutViewCard : DevExpress.XtraLayout.LayoutControlGroup
    {
        public DevExpress.Utils.GroupElementLocation HeaderButtonsLocation { get; set; }
    }
}
