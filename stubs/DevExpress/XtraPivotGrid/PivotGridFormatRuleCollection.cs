// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotGridFormatRuleCollection, written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraPivotGrid
{
    public class PivotGridFormatRuleCollection : Collection<PivotGridFormatRule>
    {
        public void AddRange(PivotGridFormatRule[] rules)
        {
            foreach (var r in rules) Add(r);
        }
    }
}
