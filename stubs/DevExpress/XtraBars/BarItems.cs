// Stand-in for DevExpress DevExpress.XtraBars.BarItems, written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraBars
{
    /// <summary>The items a BarManager or RibbonControl owns; adding one makes it raise that owner's ItemClick.</summary>
    public class BarItems : Collection<BarItem>
    {
        readonly BarManager manager;
        readonly Ribbon.RibbonControl ribbon;

        internal BarItems(BarManager manager) { this.manager = manager; }
        internal BarItems(Ribbon.RibbonControl ribbon) { this.ribbon = ribbon; }

        public void AddRange(BarItem[] items)
        {
            foreach (var i in items) Add(i);
        }

        public BarItem this[string name]
        {
            get
            {
                foreach (var i in this) if (i.Name == name) return i;
                return null;
            }
        }

        protected override void InsertItem(int index, BarItem item)
        {
            if (Contains(item)) return;
            base.InsertItem(index, item);
            if (manager != null) item.Manager = manager;
            if (ribbon != null) item.Ribbon = ribbon;
        }
    }
}
