// Stand-in for DevExpress DevExpress.XtraEditors.ProgressBarControl, written from this project's callers.
using System;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    /// <summary>A progress bar whose EditValue (Position) is a number between Properties.Minimum and Maximum.</summary>
    public class ProgressBarControl : BaseProgressBarControl
    {
        public ProgressBarControl() { base.EditValue = 0; }

        protected override RepositoryItem CreateProperties() { return new RepositoryItemProgressBar(); }

        public new RepositoryItemProgressBar Properties { get { return (RepositoryItemProgressBar)base.Properties; } }

        public int Position
        {
            get { object v = EditValue; return v == null || v is DBNull ? 0 : Convert.ToInt32(v); }
            set { EditValue = value; }
        }

        public void PerformStep() { Position = Math.Min(Properties.Maximum, Position + Properties.Step); }

        protected override void ShowValueCore(object value)
        {
            int v = value == null || value is DBNull ? 0 : Convert.ToInt32(value);
            Bar.Value = Math.Max(Bar.Minimum, Math.Min(Bar.Maximum, v));
        }

        protected internal override void OnPropertiesChanged()
        {
            Bar.Minimum = Properties.Minimum;
            Bar.Maximum = Math.Max(Properties.Minimum, Properties.Maximum);
            Bar.Step = Properties.Step;
            ShowValue();
        }

        public void Increment(int value) { Position = Math.Min(Properties.Maximum, Position + value); }

    }
}
