// Stand-in for DevExpress DevExpress.XtraEditors.Controls.ImageComboBoxItemCollection, written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraEditors.Controls
{
    public class ImageComboBoxItemCollection : Collection<ImageComboBoxItem>
    {
        public void AddRange(ImageComboBoxItem[] items)
        {
            foreach (var i in items) Add(i);
        }

        public ImageComboBoxItem GetItem(object value)
        {
            foreach (var i in this) if (ListSource.SameValue(i.Value, value)) return i;
            return null;
        }
    }
}
