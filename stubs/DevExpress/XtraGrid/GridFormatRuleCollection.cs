// Stand-in for DevExpress DevExpress.XtraGrid.GridFormatRuleCollection, written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraGrid
{
    public class GridFormatRuleCollection : Collection<GridFormatRule>
    {
    }
}
