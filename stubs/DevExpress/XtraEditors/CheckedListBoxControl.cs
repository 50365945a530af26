// Stand-in for DevExpress DevExpress.XtraEditors.CheckedListBoxControl, written from this project's callers.
using System.Windows.Forms;

namespace DevExpress.XtraEditors
{
    /// <summary>A WinForms CheckedListBox that checks on a click.</summary>
    public class CheckedListBoxControl : CheckedListBox
    {
        public CheckedListBoxControl() { CheckOnClick = true; }

        public void CheckAll() { for (int i = 0; i < Items.Count; i++) SetItemChecked(i, true); }

        public void UnCheckAll() { for (int i = 0; i < Items.Count; i++) SetItemChecked(i, false); }

        /// <summary>The item at an index, as a CheckedListBoxItem with its check state.</summary>
        public object GetItem(int index)
        {
            var item = Items[index];
            return item as Controls.CheckedListBoxItem ?? new Controls.CheckedListBoxItem(item, GetItemChecked(index));
        }

    }
}
