// Stand-in for DevExpress DevExpress.Utils.ToolTipSeparatorItem, written from this project's callers.
namespace DevExpress.Utils
{
    public class ToolTipSeparatorItem : BaseToolTipItem
    {
        internal override string Line { get { return "—"; } }
    }
}
