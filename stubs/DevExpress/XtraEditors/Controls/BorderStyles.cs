// Stand-in for DevExpress DevExpress.XtraEditors.Controls.BorderStyles, written from this project's callers.
namespace DevExpress.XtraEditors.Controls
{
    public enum BorderStyles { Default, NoBorder, Simple, Flat, UltraFlat }
}
