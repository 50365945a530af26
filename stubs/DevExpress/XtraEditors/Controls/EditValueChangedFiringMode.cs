// Stand-in for DevExpress DevExpress.XtraEditors.Controls.EditValueChangedFiringMode, written from this project's callers.
namespace DevExpress.XtraEditors.Controls
{
    public enum EditValueChangedFiringMode { Default, Buffered }
}
