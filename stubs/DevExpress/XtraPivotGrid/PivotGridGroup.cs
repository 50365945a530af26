// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotGridGroup, written from this project's callers.
using System.Collections.Generic;

namespace DevExpress.XtraPivotGrid
{
    /// <summary>Fields that expand into one another (kept; the stand-in shows the fields side by side).</summary>
    public class PivotGridGroup
    {
        public List<PivotGridField> Fields { get; } = new List<PivotGridField>();
        public string Hierarchy { get; set; }
        public bool ShowNewValues { get; set; }
        public string Caption { get; set; }
    }
}
