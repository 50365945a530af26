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

        public bool Sorted { get; set; }
        public bool AutoComplete { get; set; } = true;
        public DevExpress.Utils.DefaultBoolean AllowNullInput { get; set; }
        public bool AllowFocused { get; set; } = true;
        public DevExpress.Utils.AppearanceObject AppearanceDropDown { get; } = new DevExpress.Utils.AppearanceObject();

    }
}
