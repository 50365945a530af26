// Stand-in for DevExpress DevExpress.XtraGrid.Views.BandedGrid.BandedGridView, written from this project's callers.
using DevExpress.XtraGrid.Views.Grid;

namespace DevExpress.XtraGrid.Views.BandedGrid
{
    /// <summary>A grid view whose columns sit under bands; shown as a plain table of its columns.</summary>
    public class BandedGridView : GridView
    {
        public BandedGridView() { }
        public BandedGridView(GridControl ownerGrid) : base(ownerGrid) { }

        public GridBandCollection Bands { get; } = new GridBandCollection();
    }
}
