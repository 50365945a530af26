// Stand-in for DevExpress DevExpress.XtraEditors.Controls.ImageComboBoxItem, written from this project's callers.
namespace DevExpress.XtraEditors.Controls
{
    /// <summary>A value of an image combo box with the text (Description) shown for it.</summary>
    public class ImageComboBoxItem
    {
        public ImageComboBoxItem() { }
        public ImageComboBoxItem(string description, object value) : this(description, value, -1) { }
        public ImageComboBoxItem(string description, object value, int imageIndex) { Description = description; Value = value; ImageIndex = imageIndex; }

        public string Description { get; set; }
        public object Value { get; set; }
        public int ImageIndex { get; set; } = -1;

        public override string ToString() { return Description; }
    }
}
