// Stand-in for DevExpress DevExpress.XtraEditors.XtraForm, written from this project's callers.
using System.Windows.Forms;

namespace DevExpress.XtraEditors
{
    /// <summary>A WinForms Form.</summary>
    public class XtraForm : Form
    {
        public DevExpress.Utils.AppearanceObject Appearance { get; } = new DevExpress.Utils.AppearanceObject();
    }
}
