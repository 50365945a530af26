// Stand-in for DevExpress DevExpress.XtraBars.Bars, written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraBars
{
    public class Bars : Collection<Bar>
    {
        readonly BarManager manager;
        internal Bars(BarManager manager) { this.manager = manager; }

        public void AddRange(Bar[] bars)
        {
            foreach (var b in bars) Add(b);
        }

        public Bar this[string barName]
        {
            get
            {
                foreach (var b in this) if (b.BarName == barName) return b;
                return null;
            }
        }

        protected override void InsertItem(int index, Bar item)
        {
            if (Contains(item)) return;
            base.InsertItem(index, item);
            item.Manager = manager;
            manager.Build();
        }
    }
}
