// Stand-in for DevExpress DevExpress.XtraEditors.Controls.CheckedListBoxItemCollection, written from this project's callers.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Windows.Forms;

namespace DevExpress.XtraEditors.Controls
{
    public class CheckedListBoxItemCollection : Collection<CheckedListBoxItem>
    {
        internal event EventHandler Changed;

        public CheckedListBoxItem Add(object value) { return Add(value, null, CheckState.Unchecked, true); }
        public CheckedListBoxItem Add(object value, bool isChecked) { return Add(value, null, isChecked ? CheckState.Checked : CheckState.Unchecked, true); }
        public CheckedListBoxItem Add(object value, string description) { return Add(value, description, CheckState.Unchecked, true); }
        public CheckedListBoxItem Add(object value, string description, CheckState state, bool enabled)
        {
            var item = value as CheckedListBoxItem ?? new CheckedListBoxItem(value, description, state, enabled);
            Add(item);
            return item;
        }

        public void AddRange(CheckedListBoxItem[] items)
        {
            foreach (var i in items) Items.Add(i);
            Changed?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>Values given as they are (texts and the like) become unchecked items.</summary>
        public void AddRange(object[] items)
        {
            foreach (var i in items) Items.Add(i as CheckedListBoxItem ?? new CheckedListBoxItem(i));
            Changed?.Invoke(this, EventArgs.Empty);
        }

        public int IndexOf(object value)
        {
            for (int i = 0; i < Count; i++) if (ReferenceEquals(this[i], value) || ListSource.SameValue(this[i].Value, value)) return i;
            return -1;
        }

        /// <summary>The values of the checked items.</summary>
        public List<object> GetCheckedValues()
        {
            var list = new List<object>();
            foreach (var i in this) if (i.CheckState == CheckState.Checked) list.Add(i.Value);
            return list;
        }

        internal void OnChanged() { Changed?.Invoke(this, EventArgs.Empty); }

        protected override void InsertItem(int index, CheckedListBoxItem item) { base.InsertItem(index, item); OnChanged(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); OnChanged(); }
        protected override void ClearItems() { base.ClearItems(); OnChanged(); }
    }
}
