// Stand-in for DevExpress DevExpress.XtraBars.Navigation.NavigationPageCollection, written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraBars.Navigation
{
    public class NavigationPageCollection : Collection<NavigationPageBase>
    {
        readonly TabPane owner;
        internal NavigationPageCollection(TabPane owner) { this.owner = owner; }

        public void AddRange(NavigationPageBase[] pages)
        {
            foreach (var p in pages) Add(p);
        }

        protected override void InsertItem(int index, NavigationPageBase item) { base.InsertItem(index, item); item.Owner = owner; owner.Build(); }
        protected override void RemoveItem(int index) { this[index].Owner = null; base.RemoveItem(index); owner.Build(); }
    }
}
