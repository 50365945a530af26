// Stand-in for DevExpress DevExpress.XtraEditors.XtraUserControl, written from this project's callers.
using System.Windows.Forms;

namespace DevExpress.XtraEditors
{
    /// <summary>A WinForms UserControl.</summary>
    public class XtraUserControl : UserControl
    {
    }
}
