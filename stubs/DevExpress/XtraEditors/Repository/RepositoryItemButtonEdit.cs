// Stand-in for DevExpress DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit, written from this project's callers.
using DevExpress.XtraEditors.Controls;

namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItemButtonEdit : RepositoryItemTextEdit
    {
        readonly EditorButtonCollection buttons = new EditorButtonCollection();

        public RepositoryItemButtonEdit()
        {
            buttons.Changed += (s, e) => Refresh();
        }

        public EditorButtonCollection Buttons { get { return buttons; } }

        public event ButtonPressedEventHandler ButtonClick;
        public event ButtonPressedEventHandler ButtonPressed;

        internal void RaiseButtonClick(object sender, ButtonPressedEventArgs e) { ButtonPressed?.Invoke(sender, e); ButtonClick?.Invoke(sender, e); }

        public DevExpress.XtraEditors.Controls.TextEditStyles TextEditStyle { get; set; }

        public DevExpress.XtraEditors.Controls.BorderStyles ButtonsStyle { get; set; }

    }
}
