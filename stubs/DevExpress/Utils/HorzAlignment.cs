// Stand-in for DevExpress DevExpress.Utils.HorzAlignment, written from this project's callers.
namespace DevExpress.Utils
{
    public enum HorzAlignment { Default, Near, Center, Far }
}
