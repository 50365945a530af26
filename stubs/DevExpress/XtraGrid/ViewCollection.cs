// Stand-in for DevExpress DevExpress.XtraGrid.ViewCollection, written from this project's callers.
using System.Collections.ObjectModel;
using DevExpress.XtraGrid.Views.Base;

namespace DevExpress.XtraGrid
{
    public class ViewCollection : Collection<BaseView>
    {
        public void AddRange(BaseView[] views)
        {
            foreach (var v in views) if (!Contains(v)) Add(v);
        }
    }
}
