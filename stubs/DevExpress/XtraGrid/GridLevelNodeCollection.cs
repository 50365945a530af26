// Stand-in for DevExpress DevExpress.XtraGrid.GridLevelNodeCollection, written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraGrid
{
    public class GridLevelNodeCollection : Collection<GridLevelNode>
    {
        public void AddRange(GridLevelNode[] nodes)
        {
            foreach (var n in nodes) Add(n);
        }

        public GridLevelNode Add(string relationName, Views.Base.BaseView template)
        {
            var n = new GridLevelNode { RelationName = relationName, LevelTemplate = template };
            Add(n);
            return n;
        }
    }
}
