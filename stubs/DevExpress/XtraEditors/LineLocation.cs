// Stand-in for DevExpress DevExpress.XtraEditors.LineLocation, written from this project's callers.
namespace DevExpress.XtraEditors
{
    public enum LineLocation { Default, Top, Bottom, Left, Right, Center }
}
