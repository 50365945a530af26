// Stand-in for DevExpress DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn, written from this project's callers.
using DevExpress.XtraGrid.Columns;

namespace DevExpress.XtraGrid.Views.BandedGrid
{
    /// <summary>A grid column under a band.</summary>
    public class BandedGridColumn : GridColumn
    {
        internal GridBand OwnerBand { get; set; }
        public int RowIndex { get; set; }
    }
}
