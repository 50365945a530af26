// Stand-in for DevExpress DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn, written from this project's callers.
using DevExpress.XtraGrid.Columns;

namespace DevExpress.XtraGrid.Views.BandedGrid
{
    /// <summary>A grid column under a band.</summary>
    public class BandedGridColumn : GridColumn
    {
        public GridBand OwnerBand { get; set; }
        public int RowIndex { get; set; }
        public int ColVIndex { get; set; }
    }
}
