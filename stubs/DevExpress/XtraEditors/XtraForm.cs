// Stand-in for DevExpress DevExpress.XtraEditors.XtraForm, written from this project's callers.
using System.Windows.Forms;

namespace DevExpress.XtraEditors
{
    /// <summary>A WinForms Form.</summary>
    public class XtraForm : Form
    {
        public XtraForm() { IconOptions = new FormIconOptions(this); }

        public FormIconOptions IconOptions { get; private set; }
    }

    /// <summary>The icon of a form: Icon is the form's icon; ShowIcon shows it in the title bar.</summary>
    public class FormIconOptions
    {
        readonly Form form;
        internal FormIconOptions(Form form) { this.form = form; }

        public System.Drawing.Icon Icon { get { return form.Icon; } set { if (value != null) form.Icon = value; } }
        public bool ShowIcon { get { return form.ShowIcon; } set { form.ShowIcon = value; } }
        public System.Drawing.Image LargeImage { get; set; }
    }
}
