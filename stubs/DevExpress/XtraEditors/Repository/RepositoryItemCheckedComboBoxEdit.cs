// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit, written from this project's callers.
using DevExpress.XtraEditors.Controls;

namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItemCheckedComboBoxEdit : RepositoryItemPopupBase
    {
        public RepositoryItemCheckedComboBoxEdit() { Items.Changed += (s, e) => Refresh(); }

        public CheckedListBoxItemCollection Items { get; } = new CheckedListBoxItemCollection();
        internal char SeparatorChar { get; set; } = ',';
        public object DataSource { get; set; }
        public string DisplayMember { get; set; }
        public string ValueMember { get; set; }
        public int DropDownRows { get; set; } = 7;

    }
}
