// Stand-in for DevExpress DevExpress.Utils.ToolTipTitleItem, written from this project's callers.
namespace DevExpress.Utils
{
    public class ToolTipTitleItem : ToolTipItem
    {
    }
}
