// Stand-in for DevExpress DevExpress.XtraBars.BarItemLinkCollection, written from this project's callers.
using System;
using System.Collections.ObjectModel;

namespace DevExpress.XtraBars
{
    public class BarItemLinkCollection : Collection<BarItemLink>
    {
        internal event EventHandler Changed;

        internal void OnChanged() { Changed?.Invoke(this, EventArgs.Empty); }

        public BarItemLink Add(BarItem item) { return Add(item, false); }

        public BarItemLink Add(BarItem item, bool beginGroup)
        {
            var link = item is BarSubItem ? new BarSubItemLink(item) : item is BarButtonItem ? new BarButtonItemLink(item) : new BarItemLink(item);
            link.BeginGroup = beginGroup;
            Add(link);
            return link;
        }

        public void AddRange(BarItem[] items)
        {
            foreach (var i in items) Add(i);
        }

        public void Remove(BarItem item)
        {
            for (int i = Count - 1; i >= 0; i--) if (this[i].Item == item) RemoveAt(i);
        }

        protected override void InsertItem(int index, BarItemLink item) { base.InsertItem(index, item); item.Changed = OnChanged; OnChanged(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); OnChanged(); }
        protected override void ClearItems() { base.ClearItems(); OnChanged(); }
    }
}
