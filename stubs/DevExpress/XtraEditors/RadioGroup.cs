// Stand-in for DevExpress DevExpress.XtraEditors.RadioGroup, written from this project's callers.
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    /// <summary>A set of WinForms RadioButtons, one per item of Properties.Items; EditValue is the chosen item's Value.</summary>
    public class RadioGroup : BaseEdit
    {
        readonly FlowLayoutPanel panel = new FlowLayoutPanel { AutoScroll = true };
        bool building;

        public RadioGroup()
        {
            Host(panel);
            Size = new System.Drawing.Size(100, 96);
        }

        protected override RepositoryItem CreateProperties() { return new RepositoryItemRadioGroup(); }

        public new RepositoryItemRadioGroup Properties { get { return (RepositoryItemRadioGroup)base.Properties; } }

        public event EventHandler SelectedIndexChanged;

        public bool AutoSizeInLayoutControl { get; set; }

        public int SelectedIndex
        {
            get { return Properties.Items.GetItemIndexByValue(EditValue); }
            set { EditValue = value >= 0 && value < Properties.Items.Count ? Properties.Items[value].Value : null; }
        }

        protected override void OnEditValueChanged()
        {
            base.OnEditValueChanged();
            SelectedIndexChanged?.Invoke(this, EventArgs.Empty);
        }

        protected override void ShowValueCore(object value)
        {
            int index = Properties.Items.GetItemIndexByValue(value);
            for (int i = 0; i < panel.Controls.Count; i++) ((RadioButton)panel.Controls[i]).Checked = i == index;
        }

        protected internal override void OnPropertiesChanged()
        {
            building = true;
            panel.SuspendLayout();
            panel.Controls.Clear();
            var p = Properties;
            panel.FlowDirection = p.Columns == 1 || p.ItemsLayout == DevExpress.XtraEditors.RadioGroupItemsLayout.Column && p.Columns <= 1 ? FlowDirection.TopDown : FlowDirection.LeftToRight;
            foreach (var item in p.Items)
            {
                var it = item;
                var rb = new RadioButton { Text = item.Description, AutoSize = true, Enabled = item.Enabled && !p.ReadOnly };
                rb.CheckedChanged += (s, e) => { if (!building && rb.Checked) SetValueFromUser(it.Value); };
                panel.Controls.Add(rb);
            }
            panel.ResumeLayout();
            building = false;
            ShowValue();
        }
    }
}
