// Stand-in for DevExpress DevExpress.XtraBars.Ribbon.RibbonPageCollection, written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraBars.Ribbon
{
    public class RibbonPageCollection : Collection<RibbonPage>
    {
        RibbonControl ribbon;
        readonly RibbonPageCategory category;

        internal RibbonPageCollection(RibbonControl ribbon) { this.ribbon = ribbon; }
        internal RibbonPageCollection(RibbonPageCategory category) { this.category = category; }

        internal RibbonControl Ribbon { get { return ribbon ?? (category != null ? category.Ribbon : null); } }

        public void AddRange(RibbonPage[] pages)
        {
            foreach (var p in pages) Add(p);
        }

        public RibbonPage this[string text]
        {
            get
            {
                foreach (var p in this) if (p.Text == text || p.Name == text) return p;
                return null;
            }
        }

        protected override void InsertItem(int index, RibbonPage item)
        {
            base.InsertItem(index, item);
            item.Category = category;
            item.Ribbon = Ribbon;
            item.Refresh();
        }

        protected override void RemoveItem(int index)
        {
            var r = Ribbon;
            this[index].Ribbon = null;
            base.RemoveItem(index);
            if (r != null) r.Build();
        }

        protected override void ClearItems()
        {
            base.ClearItems();
            if (Ribbon != null) Ribbon.Build();
        }
    }
}
