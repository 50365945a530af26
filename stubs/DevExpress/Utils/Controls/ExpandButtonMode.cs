// Stand-in for DevExpress DevExpress.Utils.Controls.ExpandButtonMode, written from this project's callers.
namespace DevExpress.Utils.Controls
{
    public enum ExpandButtonMode { Normal, Inverted }
}
