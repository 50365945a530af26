// Stand-in for DevExpress DevExpress.XtraEditors.CheckedComboBoxEdit, written from this project's callers.
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    /// <summary>A text showing the checked items of Properties.Items, with a drop-down of check boxes to change
    /// them; EditValue is the checked values joined by SeparatorChar and a space.</summary>
    public class CheckedComboBoxEdit : ButtonEdit
    {
        readonly TextBox text = new TextBox { ReadOnly = true };
        readonly Button drop = new Button { Text = "▾", Dock = DockStyle.Right, Width = 22, FlatStyle = FlatStyle.Flat };
        readonly CheckedListBox list = new CheckedListBox { CheckOnClick = true, BorderStyle = System.Windows.Forms.BorderStyle.None };
        readonly ToolStripDropDown popup = new ToolStripDropDown { Padding = Padding.Empty };
        bool showing;

        public CheckedComboBoxEdit()
        {
            var host = new ToolStripControlHost(list) { Padding = Padding.Empty, Margin = Padding.Empty, AutoSize = false };
            popup.Items.Add(host);
            list.ItemCheck += (s, e) =>
            {
                if (showing) return;
                var item = Properties.Items[e.Index];
                item.CheckState = e.NewValue;
                BeginInvoke((MethodInvoker)(() => SetValueFromUser(Joined())));
            };
            drop.Click += (s, e) => ShowPopup();
            popup.Closed += (s, e) => Closed?.Invoke(this, new DevExpress.XtraEditors.Controls.ClosedEventArgs());
            Controls.Add(drop);
            Host(text);
        }

        protected override bool HostsTextBox { get { return false; } }
        protected override bool ShowsButtons { get { return false; } }

        protected override RepositoryItem CreateProperties() { return new RepositoryItemCheckedComboBoxEdit(); }

        public new RepositoryItemCheckedComboBoxEdit Properties { get { return (RepositoryItemCheckedComboBoxEdit)base.Properties; } }

        public event EventHandler Popup;
        public event DevExpress.XtraEditors.Controls.ClosedEventHandler Closed;

        string Joined()
        {
            var parts = new List<string>();
            foreach (var v in Properties.Items.GetCheckedValues()) parts.Add(Convert.ToString(v));
            return string.Join(Properties.SeparatorChar + " ", parts);
        }

        internal void ShowPopup()
        {
            showing = true;
            list.Items.Clear();
            foreach (var item in Properties.Items) list.Items.Add(item, item.CheckState == CheckState.Checked);
            showing = false;
            list.Size = new System.Drawing.Size(Math.Max(Width, 120), Math.Min(200, Math.Max(40, list.ItemHeight * (list.Items.Count + 1))));
            ((ToolStripControlHost)popup.Items[0]).Size = list.Size;
            Popup?.Invoke(this, EventArgs.Empty);
            popup.Show(this, 0, Height);
        }

        public void CheckAll() { foreach (var i in Properties.Items) i.CheckState = CheckState.Checked; EditValue = Joined(); }

        public void DeselectAll() { foreach (var i in Properties.Items) i.CheckState = CheckState.Unchecked; EditValue = Joined(); }

        /// <summary>Checks the items whose values are in the given separated list.</summary>
        public void SetEditValue(object value) { EditValue = value; }

        protected override void ShowValueCore(object value)
        {
            var wanted = new List<string>();
            foreach (var s in Convert.ToString(value ?? "").Split(Properties.SeparatorChar))
                if (s.Trim().Length > 0) wanted.Add(s.Trim());
            foreach (var i in Properties.Items) i.CheckState = wanted.Contains(Convert.ToString(i.Value).Trim()) ? CheckState.Checked : CheckState.Unchecked;
            var shown = new List<string>();
            foreach (var i in Properties.Items) if (i.CheckState == CheckState.Checked) shown.Add(i.ToString());
            text.Text = string.Join(Properties.SeparatorChar + " ", shown);
        }

        protected internal override void OnPropertiesChanged()
        {
            drop.Enabled = !Properties.ReadOnly;
            ShowValue();
        }

        /// <summary>Sets EditValue from the checked items.</summary>
        public void RefreshEditValue() { EditValue = Joined(); }

    }
}
