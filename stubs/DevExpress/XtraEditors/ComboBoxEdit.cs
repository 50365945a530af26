// Stand-in for DevExpress DevExpress.XtraEditors.ComboBoxEdit, written from this project's callers.
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    /// <summary>A combo box over a WinForms ComboBox filled from Properties.Items; the EditValue is the chosen
    /// item, or the typed text where typing is allowed.</summary>
    public class ComboBoxEdit : ButtonEdit
    {
        readonly ComboBox combo = new ComboBox { FlatStyle = FlatStyle.Flat };
        bool filling;

        public ComboBoxEdit()
        {
            combo.SelectedIndexChanged += (s, e) =>
            {
                if (filling) return;
                SetValueFromUser(combo.SelectedItem);
                SelectedIndexChanged?.Invoke(this, EventArgs.Empty);
                SelectedValueChanged?.Invoke(this, EventArgs.Empty);
            };
            combo.TextChanged += (s, e) =>
            {
                if (filling || combo.DropDownStyle == ComboBoxStyle.DropDownList || combo.SelectedIndex >= 0 && combo.Text == Convert.ToString(combo.SelectedItem)) return;
                SetValueFromUser(combo.Text);
            };
            Host(combo);
        }

        protected override bool HostsTextBox { get { return false; } }
        protected override bool ShowsButtons { get { return false; } }

        protected override RepositoryItem CreateProperties() { return new RepositoryItemComboBox(); }

        public new RepositoryItemComboBox Properties { get { return (RepositoryItemComboBox)base.Properties; } }

        public event EventHandler SelectedIndexChanged;
        public event EventHandler SelectedValueChanged;

        public int SelectedIndex
        {
            get { return Properties.Items.IndexOf(EditValue); }
            set { EditValue = value >= 0 && value < Properties.Items.Count ? Properties.Items[value] : null; }
        }

        public object SelectedItem
        {
            get { return SelectedIndex >= 0 ? EditValue : null; }
            set { EditValue = value; }
        }

        protected override void ShowValueCore(object value)
        {
            bool was = filling;
            filling = true;
            try
            {
                int index = -1;
                for (int i = 0; i < combo.Items.Count; i++) if (ListSource.SameValue(combo.Items[i], value)) { index = i; break; }
                combo.SelectedIndex = index;
                if (index < 0 && combo.DropDownStyle != ComboBoxStyle.DropDownList) combo.Text = DisplayText(value);
            }
            finally { filling = was; }
        }

        protected internal override void OnPropertiesChanged()
        {
            filling = true;
            try
            {
                var p = Properties;
                combo.DropDownStyle = p.TextEditStyle == TextEditStyles.Standard ? ComboBoxStyle.DropDown : ComboBoxStyle.DropDownList;
                combo.Enabled = !p.ReadOnly;
                combo.BeginUpdate();
                combo.Items.Clear();
                foreach (var i in p.Items) if (i != null) combo.Items.Add(i);
                combo.EndUpdate();
            }
            finally { filling = false; }
            ShowValue();
        }

        ListBoxDrawItemEventHandler drawItem;

        /// <summary>Handlers draw the drop-down items themselves.</summary>
        public event ListBoxDrawItemEventHandler DrawItem
        {
            add
            {
                drawItem += value;
                combo.DrawMode = DrawMode.OwnerDrawFixed;
                combo.DrawItem -= DrawComboItem;
                combo.DrawItem += DrawComboItem;
            }
            remove { drawItem -= value; }
        }

        void DrawComboItem(object sender, DrawItemEventArgs e)
        {
            if (e.Index < 0) return;
            var look = new DevExpress.Utils.AppearanceObject { ForeColor = e.ForeColor, BackColor = e.BackColor, Font = e.Font };
            var args = new ListBoxDrawItemEventArgs(e.Graphics, e.Bounds, e.Index, combo.Items[e.Index], look);
            if (drawItem != null) drawItem(this, args);
            if (args.Handled) return;
            e.DrawBackground();
            TextRenderer.DrawText(e.Graphics, Convert.ToString(combo.Items[e.Index]), look.Font ?? e.Font, e.Bounds, look.ForeColor, TextFormatFlags.Left | TextFormatFlags.VerticalCenter);
        }

    }
}
