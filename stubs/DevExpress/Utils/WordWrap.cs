// Stand-in for DevExpress DevExpress.Utils.WordWrap, written from this project's callers.
namespace DevExpress.Utils
{
    public enum WordWrap { Default, Wrap, NoWrap }
}
