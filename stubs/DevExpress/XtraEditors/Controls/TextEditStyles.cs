// Stand-in for DevExpress DevExpress.XtraEditors.Controls.TextEditStyles, written from this project's callers.
namespace DevExpress.XtraEditors.Controls
{
    public enum TextEditStyles { Standard, DisableTextEditor, HideTextEditor }
}
