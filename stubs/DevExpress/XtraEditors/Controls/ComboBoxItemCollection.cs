// Stand-in for DevExpress DevExpress.XtraEditors.Controls.ComboBoxItemCollection, written from this project's callers.
using System;
using System.Collections;
using System.Collections.ObjectModel;

namespace DevExpress.XtraEditors.Controls
{
    /// <summary>The items a combo box offers.</summary>
    public class ComboBoxItemCollection : Collection<object>
    {
        internal event EventHandler Changed;
        int updating;

        public void AddRange(ICollection items)
        {
            BeginUpdate();
            foreach (var i in items) Add(i);
            EndUpdate();
        }

        public void BeginUpdate() { updating++; }

        public void EndUpdate()
        {
            if (updating > 0) updating--;
            if (updating == 0) Changed?.Invoke(this, EventArgs.Empty);
        }

        void OnChanged() { if (updating == 0) Changed?.Invoke(this, EventArgs.Empty); }

        protected override void InsertItem(int index, object item) { base.InsertItem(index, item); OnChanged(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); OnChanged(); }
        protected override void ClearItems() { base.ClearItems(); OnChanged(); }
        protected override void SetItem(int index, object item) { base.SetItem(index, item); OnChanged(); }
    }
}
