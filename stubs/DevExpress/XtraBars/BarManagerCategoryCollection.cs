// Stand-in for DevExpress DevExpress.XtraBars.BarManagerCategoryCollection, written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraBars
{
    public class BarManagerCategoryCollection : Collection<BarManagerCategory>
    {
        public void AddRange(BarManagerCategory[] categories)
        {
            foreach (var c in categories) Add(c);
        }
    }
}
