// Stand-in for DevExpress DevExpress.XtraEditors.TimeEdit, written from this project's callers.
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    /// <summary>A time editor over a WinForms DateTimePicker in time format; EditValue is a DateTime.</summary>
    public class TimeEdit : ButtonEdit
    {
        readonly DateTimePicker picker = new DateTimePicker { Format = DateTimePickerFormat.Time, ShowUpDown = true };

        public TimeEdit()
        {
            picker.ValueChanged += (s, e) => SetValueFromUser(picker.Value);
            Host(picker);
        }

        protected override bool HostsTextBox { get { return false; } }
        protected override bool ShowsButtons { get { return false; } }

        protected override RepositoryItem CreateProperties() { return new RepositoryItemTimeEdit(); }

        public new RepositoryItemTimeEdit Properties { get { return (RepositoryItemTimeEdit)base.Properties; } }

        public DateTime Time
        {
            get { object v = EditValue; return v is DateTime ? (DateTime)v : DateTime.MinValue; }
            set { EditValue = value; }
        }

        protected override void ShowValueCore(object value)
        {
            if (value is DateTime && (DateTime)value >= DateTimePicker.MinimumDateTime) picker.Value = (DateTime)value;
            else if (value is TimeSpan) picker.Value = DateTime.Today + (TimeSpan)value;
        }

        protected internal override void OnPropertiesChanged()
        {
            picker.Enabled = !Properties.ReadOnly;
            ShowValue();
        }
    }
}
