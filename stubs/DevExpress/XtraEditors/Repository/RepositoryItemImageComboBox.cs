// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox, written from this project's callers.
using DevExpress.XtraEditors.Controls;

namespace DevExpress.XtraEditors.Repository
{
    /// <summary>A combo box kind whose items pair a value with a description; grid cells show the description.</summary>
    public class RepositoryItemImageComboBox : RepositoryItemComboBox
    {
        public new ImageComboBoxItemCollection Items { get; } = new ImageComboBoxItemCollection();
        public object SmallImages { get; set; }
    }
}
