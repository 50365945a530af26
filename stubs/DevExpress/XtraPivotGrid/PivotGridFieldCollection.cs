// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotGridFieldCollection, written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraPivotGrid
{
    public class PivotGridFieldCollection : Collection<PivotGridField>
    {
        public void AddRange(PivotGridField[] fields)
        {
            foreach (var f in fields) Add(f);
        }

        public PivotGridField Add(string fieldName, PivotArea area)
        {
            var f = new PivotGridField(fieldName, area);
            Add(f);
            return f;
        }

        public PivotGridField this[string name]
        {
            get
            {
                foreach (var f in this) if (f.Name == name || f.FieldName == name) return f;
                return null;
            }
        }
    }
}
