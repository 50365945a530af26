// Stand-in for DevExpress DevExpress.XtraLayout.SizeConstraintsType, written from this project's callers.
namespace DevExpress.XtraLayout
{
    public enum SizeConstraintsType { Default, Custom }
}
