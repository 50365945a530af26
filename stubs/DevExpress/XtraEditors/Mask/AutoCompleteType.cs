// Stand-in for DevExpress DevExpress.XtraEditors.Mask.AutoCompleteType, written from this project's callers.
namespace DevExpress.XtraEditors.Mask
{
    public enum AutoCompleteType { Default, None, Strong }
}
