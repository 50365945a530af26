// Stand-in for DevExpress DevExpress.XtraGrid.Views.Base.ColumnViewOptionsFind, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Base
{
    /// <summary>Settings of a view's find panel (a text box above the rows that filters them).</summary>
    public class ColumnViewOptionsFind
    {
        internal System.Action Changed;
        bool alwaysVisible;

        public bool AlwaysVisible { get { return alwaysVisible; } set { alwaysVisible = value; Changed?.Invoke(); } }
        public bool ShowCloseButton { get; set; } = true;
        public DevExpress.XtraEditors.FindMode FindMode { get; set; }

    }
}
