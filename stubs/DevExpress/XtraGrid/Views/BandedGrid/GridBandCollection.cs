// Stand-in for DevExpress DevExpress.XtraGrid.Views.BandedGrid.GridBandCollection, written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraGrid.Views.BandedGrid
{
    public class GridBandCollection : Collection<GridBand>
    {
        public void AddRange(GridBand[] bands)
        {
            foreach (var b in bands) Add(b);
        }

    }
}
