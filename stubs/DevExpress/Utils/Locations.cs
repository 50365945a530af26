// Stand-in for DevExpress DevExpress.Utils.Locations, written from this project's callers.
namespace DevExpress.Utils
{
    public enum Locations { Default, Top, Bottom, Left, Right }
}
