// Stand-in for DevExpress DevExpress.Utils.BaseToolTipItem, written from this project's callers.
namespace DevExpress.Utils
{
    /// <summary>A line of a SuperToolTip.</summary>
    public class BaseToolTipItem
    {
        internal virtual string Line { get { return ""; } }
    }
}
