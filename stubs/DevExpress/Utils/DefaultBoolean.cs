// Stand-in for DevExpress DevExpress.Utils.DefaultBoolean, written from this project's callers.
namespace DevExpress.Utils
{
    public enum DefaultBoolean { True, False, Default }
}
