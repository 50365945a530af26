// Stand-in for DevExpress DevExpress.XtraGrid.Views.Layout.LayoutView, written from this project's callers.
using DevExpress.XtraGrid.Views.Grid;

namespace DevExpress.XtraGrid.Views.Layout
{
    /// <summary>A card view of the rows; the stand-in shows the cards' fields as the columns of a table.</summary>
    public class LayoutView : GridView
    {
        public LayoutView() { }
        public LayoutView(GridControl ownerGrid) : base(ownerGrid) { }

        public LayoutViewCard TemplateCard { get; set; }
    }
}
