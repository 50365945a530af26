// Stand-in for DevExpress DevExpress.Utils.SuperToolTip, written from this project's callers.
using System.Collections.Generic;

namespace DevExpress.Utils
{
    /// <summary>A tooltip of several lines (title, text, separators); shown as their plain text.</summary>
    public class SuperToolTip
    {
        public ToolTipItemCollection Items { get; } = new ToolTipItemCollection();

        public void Setup(SuperToolTipSetupArgs info)
        {
            Items.Clear();
            if (!string.IsNullOrEmpty(info.Title.Text)) Items.Add(new ToolTipTitleItem { Text = info.Title.Text });
            if (!string.IsNullOrEmpty(info.Contents.Text)) Items.Add(new ToolTipItem { Text = info.Contents.Text });
            if (!string.IsNullOrEmpty(info.Footer.Text))
            {
                if (info.ShowFooterSeparator) Items.Add(new ToolTipSeparatorItem());
                Items.Add(new ToolTipTitleItem { Text = info.Footer.Text });
            }
        }

        public override string ToString()
        {
            var lines = new List<string>();
            foreach (var i in Items) if (!string.IsNullOrEmpty(i.Line)) lines.Add(i.Line);
            return string.Join("\n", lines);
        }
    }
}
