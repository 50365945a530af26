// Stand-in for DevExpress DevExpress.XtraEditors.ListBoxControl, written from this project's callers.
using System.Windows.Forms;

namespace DevExpress.XtraEditors
{
    /// <summary>A WinForms ListBox.</summary>
    public class ListBoxControl : ListBox
    {
    }
}
