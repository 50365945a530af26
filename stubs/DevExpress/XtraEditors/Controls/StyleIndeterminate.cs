// Stand-in for DevExpress DevExpress.XtraEditors.Controls.StyleIndeterminate, written from this project's callers.
namespace DevExpress.XtraEditors.Controls
{
    public enum StyleIndeterminate { Unchecked, Checked, Grayed, Inactive }
}
