// Stand-in for DevExpress DevExpress.XtraBars.BarButtonItem, written from this project's callers.
using System.ComponentModel;

namespace DevExpress.XtraBars
{
    public class BarButtonItem : BarItem
    {
        bool down;

        public BarButtonItem() { }
        public BarButtonItem(BarManager manager, string caption) { Manager = manager; Caption = caption; if (manager != null) manager.Items.Add(this); }

        public BarButtonStyle ButtonStyle { get; set; }
        public bool Down { get { return down; } set { down = value; OnChanged(); } }
        public int GroupIndex { get; set; }
        public bool ActAsDropDown { get; set; }
        public PopupMenu DropDownControl { get; set; }

        protected override void OnClick(ItemClickEventArgs e)
        {
            if (ButtonStyle == BarButtonStyle.Check) Down = !down;
        }
    }
}
