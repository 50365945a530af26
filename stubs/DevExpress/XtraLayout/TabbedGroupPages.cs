// Stand-in for DevExpress DevExpress.XtraLayout.TabbedGroupPages (TabbedControlGroup.TabPages), written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraLayout
{
    public class TabbedGroupPages : Collection<LayoutControlGroup>
    {
        readonly TabbedControlGroup owner;
        internal TabbedGroupPages(TabbedControlGroup owner) { this.owner = owner; }

        public void AddRange(LayoutControlGroup[] groups)
        {
            foreach (var g in groups) Add(g);
        }

        public void AddRange(BaseLayoutItem[] items)
        {
            foreach (var g in items) Add((LayoutControlGroup)g);
        }

        public LayoutControlGroup Add() { var g = new LayoutControlGroup(); Add(g); return g; }

        protected override void InsertItem(int index, LayoutControlGroup item)
        {
            base.InsertItem(index, item);
            item.TabOwner = owner;
            owner.Relayout();
        }
    }
}
