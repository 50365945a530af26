// Stand-in for DevExpress DevExpress.XtraBars.LinkPersistInfo, written from this project's callers.
namespace DevExpress.XtraBars
{
    /// <summary>How a designer lists an item in a bar or submenu (the item, a group start, a caption of its own).</summary>
    public class LinkPersistInfo
    {
        public LinkPersistInfo() { }
        public LinkPersistInfo(BarItem item) { Item = item; }
        public LinkPersistInfo(BarItem item, bool beginGroup) { Item = item; BeginGroup = beginGroup; }
        public LinkPersistInfo(BarLinkUserDefines userDefine, BarItem item, string caption)
        {
            UserDefine = userDefine; Item = item; UserCaption = caption;
        }
        public LinkPersistInfo(BarLinkUserDefines userDefine, BarItem item, BarItemPaintStyle paintStyle)
        {
            UserDefine = userDefine; Item = item;
        }
        public LinkPersistInfo(BarLinkUserDefines userDefine, BarItem item, string caption, bool beginGroup, bool mostRecentlyUsed,
            bool visible, int width, System.Drawing.Image glyph, BarItemPaintStyle paintStyle)
            : this(userDefine, item, caption)
        {
            BeginGroup = beginGroup;
        }

        public BarItem Item { get; set; }
        internal bool BeginGroup { get; set; }
        internal BarLinkUserDefines UserDefine { get; set; }
        internal string UserCaption { get; set; }
    }
}
