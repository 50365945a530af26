// Stand-in for DevExpress DevExpress.XtraEditors.CheckedListBoxControl, written from this project's callers.
using System.Windows.Forms;

namespace DevExpress.XtraEditors
{
    /// <summary>A WinForms CheckedListBox that checks on a click.</summary>
    public class CheckedListBoxControl : CheckedListBox, System.ComponentModel.ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }

        public CheckedListBoxControl() { CheckOnClick = true; }

        public void CheckAll() { for (int i = 0; i < Items.Count; i++) SetItemChecked(i, true); }

        public void UnCheckAll() { for (int i = 0; i < Items.Count; i++) SetItemChecked(i, false); }

        /// <summary>Raised once an item's check has changed, with its index and new state; a handler may set the
        /// item's CheckState back, which the list then shows.</summary>
        public new event Controls.ItemCheckEventHandler ItemCheck;

        protected override void OnItemCheck(System.Windows.Forms.ItemCheckEventArgs e)
        {
            base.OnItemCheck(e);
            if (ItemCheck == null) return;
            int index = e.Index;
            MethodInvoker raise = () =>
            {
                ItemCheck?.Invoke(this, new Controls.ItemCheckEventArgs(index, GetItemCheckState(index)));
                var item = Items[index] as Controls.CheckedListBoxItem;
                if (item != null && item.CheckState != GetItemCheckState(index)) SetItemCheckState(index, item.CheckState);
            };
            if (IsHandleCreated) BeginInvoke(raise); else raise();
        }

        /// <summary>The item at an index, as a CheckedListBoxItem with its check state.</summary>
        public object GetItem(int index)
        {
            var item = Items[index];
            return item as Controls.CheckedListBoxItem ?? new Controls.CheckedListBoxItem(item, GetItemChecked(index));
        }

    }
}
