// Stand-in for DevExpress DevExpress.XtraEditors.CheckEdit, written from this project's callers.
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    /// <summary>A check box over a WinForms CheckBox; EditValue is Properties.ValueChecked or ValueUnchecked.</summary>
    public class CheckEdit : BaseEdit
    {
        readonly CheckBox box = new CheckBox();

        public CheckEdit()
        {
            box.CheckedChanged += (s, e) =>
            {
                SetValueFromUser(box.Checked ? Properties.ValueChecked : Properties.ValueUnchecked);
                CheckedChanged?.Invoke(this, EventArgs.Empty);
                Properties.RaiseCheckedChanged(this);
            };
            Host(box);
            base.EditValue = false;
            Size = new System.Drawing.Size(75, 19);
        }

        protected override RepositoryItem CreateProperties() { return new RepositoryItemCheckEdit(); }

        public new RepositoryItemCheckEdit Properties { get { return (RepositoryItemCheckEdit)base.Properties; } }

        public event EventHandler CheckedChanged;

        public bool Checked
        {
            get { return box.Checked; }
            set { EditValue = value ? Properties.ValueChecked : Properties.ValueUnchecked; }
        }

        public CheckState CheckState { get { return box.CheckState; } set { Checked = value == CheckState.Checked; } }

        protected override void ShowValueCore(object value)
        {
            bool check = ListSource.SameValue(value, Properties.ValueChecked) || value is bool && (bool)value && Properties.ValueChecked is bool;
            if (box.Checked != check) box.Checked = check;
        }

        protected internal override void OnPropertiesChanged()
        {
            box.Text = Properties.Caption;
            box.AutoCheck = !Properties.ReadOnly;
            base.OnPropertiesChanged();
        }

        public override string Text { get { return Properties.Caption; } set { Properties.Caption = value; } }
    }
}
