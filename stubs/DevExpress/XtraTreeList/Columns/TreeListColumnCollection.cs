// Stand-in for DevExpress DevExpress.XtraTreeList.Columns.TreeListColumnCollection, written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraTreeList.Columns
{
    public class TreeListColumnCollection : Collection<TreeListColumn>
    {
        public void AddRange(TreeListColumn[] columns)
        {
            foreach (var c in columns) Add(c);
        }

        public TreeListColumn this[string fieldName]
        {
            get
            {
                foreach (var c in this) if (c.FieldName == fieldName) return c;
                return null;
            }
        }
    }
}
