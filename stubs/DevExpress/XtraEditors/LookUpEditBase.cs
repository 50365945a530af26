// Stand-in for DevExpress DevExpress.XtraEditors.LookUpEditBase, written from this project's callers.
using System;
using System.Collections;
using System.Windows.Forms;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    /// <summary>A drop-down list (WinForms ComboBox) of the rows of Properties.DataSource; the EditValue is
    /// the ValueMember of the chosen row and the text its DisplayMember.</summary>
    public class LookUpEditBase : ButtonEdit
    {
        sealed class Entry
        {
            public object Row, Key; public string Text;
            public override string ToString() { return Text; }
        }

        readonly ComboBox combo = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, FlatStyle = FlatStyle.Flat };
        bool filling;

        public LookUpEditBase()
        {
            combo.SelectedIndexChanged += (s, e) =>
            {
                if (filling) return;
                var entry = combo.SelectedItem as Entry;
                SetValueFromUser(entry == null ? null : entry.Key);
            };
            combo.DropDown += (s, e) => Fill();
            combo.DropDownClosed += (s, e) => Closed?.Invoke(this, new DevExpress.XtraEditors.Controls.ClosedEventArgs());
            Host(combo);
        }

        protected override bool HostsTextBox { get { return false; } }
        protected override bool ShowsButtons { get { return false; } }

        protected override RepositoryItem CreateProperties() { return new RepositoryItemLookUpEditBase(); }

        public new RepositoryItemLookUpEditBase Properties { get { return (RepositoryItemLookUpEditBase)base.Properties; } }

        /// <summary>Reads the list again from the data source and selects the row of EditValue.</summary>
        void Fill()
        {
            filling = true;
            try
            {
                combo.BeginUpdate();
                combo.Items.Clear();
                var p = Properties;
                foreach (object row in p.Rows())
                    combo.Items.Add(new Entry { Row = row, Key = string.IsNullOrEmpty(p.ValueMember) ? row : p.KeyOf(row), Text = p.DisplayOf(row) });
                combo.EndUpdate();
                Select(EditValue);
            }
            finally { filling = false; }
        }

        void Select(object value)
        {
            bool was = filling;
            filling = true;
            try
            {
                int index = -1;
                for (int i = 0; i < combo.Items.Count; i++)
                    if (ListSource.SameValue(((Entry)combo.Items[i]).Key, value)) { index = i; break; }
                combo.SelectedIndex = index;
            }
            finally { filling = was; }
        }

        protected override void ShowValueCore(object value) { Select(value); }

        protected internal override void OnPropertiesChanged()
        {
            combo.Enabled = !Properties.ReadOnly;
            Fill();
        }

        protected override string DisplayText(object value)
        {
            object row = Properties.GetDataSourceRowByKeyValue(value);
            return row == null ? Properties.NullText ?? "" : Properties.DisplayOf(row);
        }

        public override string Text
        {
            get { return DisplayText(EditValue); }
            set
            {
                foreach (object row in Properties.Rows())
                    if (Properties.DisplayOf(row) == value) { EditValue = Properties.KeyOf(row); return; }
                EditValue = null;
            }
        }

        /// <summary>The row of the list the EditValue stands for.</summary>
        public object GetSelectedDataRow() { return Properties.GetDataSourceRowByKeyValue(EditValue); }

        public int ItemIndex
        {
            get { return combo.SelectedIndex; }
            set { if (combo.Items.Count == 0) Fill(); EditValue = value >= 0 && value < combo.Items.Count ? ((Entry)combo.Items[value]).Key : null; }
        }

        public event DevExpress.XtraEditors.Controls.ClosedEventHandler Closed;

        internal void ShowPopup() { combo.DroppedDown = true; }
        public void ClosePopup() { combo.DroppedDown = false; }
    }
}
