// Stand-in for DevExpress DevExpress.XtraGrid.Views.BandedGrid.AdvBandedGridView, written from this project's callers.
namespace DevExpress.XtraGrid.Views.BandedGrid
{
    public class AdvBandedGridView : BandedGridView
    {
        public AdvBandedGridView() { }
        public AdvBandedGridView(GridControl ownerGrid) : base(ownerGrid) { }
    }
}
