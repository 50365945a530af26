// Stand-in for DevExpress DevExpress.XtraEditors.DateEdit, written from this project's callers.
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    /// <summary>A date editor over a WinForms DateTimePicker; EditValue is a DateTime, or null when empty.</summary>
    public class DateEdit : ButtonEdit
    {
        readonly DateTimePicker picker = new DateTimePicker { Format = DateTimePickerFormat.Short };

        public DateEdit()
        {
            picker.ValueChanged += (s, e) => SetValueFromUser(picker.Value);
            Host(picker);
        }

        protected override bool HostsTextBox { get { return false; } }
        protected override bool ShowsButtons { get { return false; } }

        protected override RepositoryItem CreateProperties() { return new RepositoryItemDateEdit(); }

        public new RepositoryItemDateEdit Properties { get { return (RepositoryItemDateEdit)base.Properties; } }

        public override object EditValue
        {
            get { return base.EditValue; }
            set
            {
                if (value is string)
                {
                    DateTime d;
                    value = DateTime.TryParse((string)value, out d) ? (object)d : null;
                }
                base.EditValue = value is DBNull ? null : value;
            }
        }

        public DateTime DateTime
        {
            get { object v = EditValue; return v is DateTime ? (DateTime)v : DateTime.MinValue; }
            set { EditValue = value; }
        }

        protected override void ShowValueCore(object value)
        {
            if (value is DateTime)
            {
                var d = (DateTime)value;
                if (d < picker.MinDate) d = picker.MinDate;
                if (d > picker.MaxDate) d = picker.MaxDate;
                picker.Format = DateTimePickerFormat.Short;
                picker.Value = d;
            }
            else
            {
                picker.Format = DateTimePickerFormat.Custom;
                picker.CustomFormat = " ";
            }
        }

        protected internal override void OnPropertiesChanged()
        {
            var p = Properties;
            picker.Enabled = !p.ReadOnly;
            picker.MinDate = p.MinValue < DateTimePicker.MinimumDateTime ? DateTimePicker.MinimumDateTime : p.MinValue;
            picker.MaxDate = p.MaxValue > DateTimePicker.MaximumDateTime ? DateTimePicker.MaximumDateTime : p.MaxValue;
            ShowValue();
        }
    }
}
