// Stand-in for DevExpress DevExpress.Utils.SuperToolTip, written from this project's callers.
using System.Collections.Generic;

namespace DevExpress.Utils
{
    /// <summary>A tooltip of several lines (title, text, separators); shown as their plain text.</summary>
    public class SuperToolTip
    {
        public ToolTipItemCollection Items { get; } = new ToolTipItemCollection();

        public override string ToString()
        {
            var lines = new List<string>();
            foreach (var i in Items) if (!string.IsNullOrEmpty(i.Line)) lines.Add(i.Line);
            return string.Join("\n", lines);
        }
    }
}
