// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotGridGroupCollection, written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraPivotGrid
{
    public class PivotGridGroupCollection : Collection<PivotGridGroup>
    {
        public void AddRange(PivotGridGroup[] groups)
        {
            foreach (var g in groups) Add(g);
        }
    }
}
