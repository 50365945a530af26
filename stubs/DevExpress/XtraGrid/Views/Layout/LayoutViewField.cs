// Stand-in for DevExpress DevExpress.XtraGrid.Views.Layout.LayoutViewField, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Layout
{
    /// <summary>The place of a column's value on a card.</summary>
    public class LayoutViewField : DevExpress.XtraLayout.BaseLayoutItem
    {
        public int EditorPreferredWidth { get; set; }
    }
}
