// Stand-in for DevExpress DevExpress.XtraBars.BarItemLink, written from this project's callers.
namespace DevExpress.XtraBars
{
    /// <summary>A place where an item is shown (in a group, bar or menu).</summary>
    public class BarItemLink
    {
        bool beginGroup;
        internal System.Action Changed;

        public BarItemLink(BarItem item) { Item = item; }

        public BarItem Item { get; private set; }
        internal bool BeginGroup { get { return beginGroup; } set { beginGroup = value; Changed?.Invoke(); } }
        /// <summary>The link's own caption (from a LinkPersistInfo), shown instead of the item's when not empty.</summary>
        internal string UserCaption { get; set; }

        public string Caption { get { return string.IsNullOrEmpty(UserCaption) ? Item.Caption : UserCaption; } }
        public bool Visible { get; set; } = true;
    }
}
