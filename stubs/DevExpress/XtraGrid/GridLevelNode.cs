// Stand-in for DevExpress DevExpress.XtraGrid.GridLevelNode, written from this project's callers.
using DevExpress.XtraGrid.Views.Base;

namespace DevExpress.XtraGrid
{
    /// <summary>A detail level of a master-detail grid (the stand-in shows the master rows only).</summary>
    public class GridLevelNode
    {
        public string RelationName { get; set; }
        public BaseView LevelTemplate { get; set; }
        public GridLevelNodeCollection Nodes { get; } = new GridLevelNodeCollection();
    }
}
