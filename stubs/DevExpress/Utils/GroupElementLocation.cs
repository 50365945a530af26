// Stand-in for DevExpress DevExpress.Utils.GroupElementLocation, written from this project's callers.
namespace DevExpress.Utils
{
    public enum GroupElementLocation { Default, AfterText }
}
