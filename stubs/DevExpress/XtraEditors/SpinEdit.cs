// Stand-in for DevExpress DevExpress.XtraEditors.SpinEdit, written from this project's callers.
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    /// <summary>A number editor over a WinForms NumericUpDown; EditValue and Value are decimals.</summary>
    public class SpinEdit : ButtonEdit
    {
        readonly NumericUpDown spin = new NumericUpDown { Minimum = decimal.MinValue, Maximum = decimal.MaxValue, DecimalPlaces = 2 };

        public SpinEdit()
        {
            spin.ValueChanged += (s, e) => SetValueFromUser(spin.Value);
            Host(spin);
            base.EditValue = 0m;
        }

        protected override bool HostsTextBox { get { return false; } }
        protected override bool ShowsButtons { get { return false; } }

        protected override RepositoryItem CreateProperties() { return new RepositoryItemSpinEdit(); }

        public new RepositoryItemSpinEdit Properties { get { return (RepositoryItemSpinEdit)base.Properties; } }

        public override object EditValue
        {
            get { return base.EditValue; }
            set { base.EditValue = value == null || value is DBNull || value is string && ((string)value).Trim() == "" ? value : (object)Convert.ToDecimal(value); }
        }

        public decimal Value
        {
            get { object v = EditValue; return v == null || v is DBNull ? 0m : Convert.ToDecimal(v); }
            set { EditValue = value; }
        }

        protected override void ShowValueCore(object value)
        {
            decimal d = value == null || value is DBNull || value is string ? 0m : Convert.ToDecimal(value);
            spin.Value = Math.Max(spin.Minimum, Math.Min(spin.Maximum, d));
        }

        protected internal override void OnPropertiesChanged()
        {
            var p = Properties;
            bool limited = p.MinValue != 0 || p.MaxValue != 0;
            spin.Minimum = limited ? p.MinValue : decimal.MinValue;
            spin.Maximum = limited ? Math.Max(p.MinValue, p.MaxValue) : decimal.MaxValue;
            spin.Increment = p.Increment;
            spin.DecimalPlaces = p.IsFloatValue ? 2 : 0;
            spin.ReadOnly = p.ReadOnly;
            spin.Increment = p.ReadOnly ? 0 : p.Increment;
            ShowValue();
        }
    }
}
