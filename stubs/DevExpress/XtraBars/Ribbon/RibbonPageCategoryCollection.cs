// Stand-in for DevExpress DevExpress.XtraBars.Ribbon.RibbonPageCategoryCollection, written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraBars.Ribbon
{
    public class RibbonPageCategoryCollection : Collection<RibbonPageCategory>
    {
        readonly RibbonControl ribbon;
        internal RibbonPageCategoryCollection(RibbonControl ribbon) { this.ribbon = ribbon; }

        public void AddRange(RibbonPageCategory[] categories)
        {
            foreach (var c in categories) Add(c);
        }

        protected override void InsertItem(int index, RibbonPageCategory item) { base.InsertItem(index, item); item.Ribbon = ribbon; ribbon.Build(); }
    }
}
