// Stand-in for DevExpress DevExpress.Utils.GroupStyle, written from this project's callers.
namespace DevExpress.Utils
{
    public enum GroupStyle { Default, Title, Card, Light }
}
