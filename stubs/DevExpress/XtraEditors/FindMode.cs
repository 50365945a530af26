// Stand-in for DevExpress DevExpress.XtraEditors.FindMode, written from this project's callers.
namespace DevExpress.XtraEditors
{
    public enum FindMode { Default, Always }
}
