// Stand-in for DevExpress DevExpress.XtraLayout.Utils.InsertType, written from this project's callers.
namespace DevExpress.XtraLayout.Utils
{
    public enum InsertType { Left, Right, Top, Bottom }
}
