// Stand-in for DevExpress DevExpress.XtraBars.BarCheckItem, written from this project's callers.
namespace DevExpress.XtraBars
{
    /// <summary>A bar item that is checked or not; a click toggles it.</summary>
    public class BarCheckItem : BarItem
    {
        bool isChecked;

        public bool Checked
        {
            get { return isChecked; }
            set
            {
                if (isChecked == value) return;
                isChecked = value;
                OnChanged();
                CheckedChanged?.Invoke(this, new ItemClickEventArgs(this, null));
            }
        }

        public int GroupIndex { get; set; }

        public event ItemClickEventHandler CheckedChanged;

        protected override void OnClick(ItemClickEventArgs e) { Checked = !isChecked; }
    }
}
