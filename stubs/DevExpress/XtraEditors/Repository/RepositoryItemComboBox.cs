// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemComboBox, written from this project's callers.
using DevExpress.XtraEditors.Controls;

namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItemComboBox : RepositoryItemPopupBase
    {
        readonly ComboBoxItemCollection items = new ComboBoxItemCollection();
        TextEditStyles textEditStyle;

        public RepositoryItemComboBox() { items.Changed += (s, e) => Refresh(); }

        public ComboBoxItemCollection Items { get { return items; } }
        public new TextEditStyles TextEditStyle { get { return textEditStyle; } set { textEditStyle = value; Refresh(); } }
        public DevExpress.Utils.DefaultBoolean AllowDropDownWhenReadOnly { get; set; }
        public int DropDownRows { get; set; } = 7;
        public bool NullValuePromptShowForEmptyValue { get; set; }

    }
}
