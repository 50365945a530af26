// Stand-in for DevExpress DevExpress.XtraEditors.CheckButton, written from this project's callers.
using System;

namespace DevExpress.XtraEditors
{
    /// <summary>A button that stays pressed (Checked) until clicked again.</summary>
    public class CheckButton : SimpleButton
    {
        bool isChecked;

        public bool Checked
        {
            get { return isChecked; }
            set
            {
                if (isChecked == value) return;
                isChecked = value;
                FlatStyle = value ? System.Windows.Forms.FlatStyle.Flat : System.Windows.Forms.FlatStyle.Standard;
                CheckedChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public int GroupIndex { get; set; } = -1;

        public event EventHandler CheckedChanged;

        protected override void OnClick(EventArgs e)
        {
            Checked = !isChecked;
            base.OnClick(e);
        }
    }
}
