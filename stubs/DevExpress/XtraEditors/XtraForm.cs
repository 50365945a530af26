// Stand-in for DevExpress DevExpress.XtraEditors.XtraForm, written from this project's callers.
using System.Windows.Forms;
using DevExpress.Utils;

namespace DevExpress.XtraEditors
{
    /// <summary>A WinForms Form.</summary>
    public class XtraForm : Form
    {
        readonly AppearanceObject appearance = new AppearanceObject();
        readonly FormIconOptions iconOptions;

        public XtraForm() { iconOptions = new FormIconOptions(this); }

        public AppearanceObject Appearance { get { return appearance; } }
        public FormIconOptions IconOptions { get { return iconOptions; } }
    }
}
