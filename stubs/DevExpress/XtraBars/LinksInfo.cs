// Stand-in for DevExpress DevExpress.XtraBars.LinksInfo, written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraBars
{
    /// <summary>The designer's list of a bar's or submenu's links; the owner turns it into ItemLinks.</summary>
    public class LinksInfo : Collection<LinkPersistInfo>
    {
        readonly BarItemLinkCollection links;

        internal LinksInfo(BarItemLinkCollection links) { this.links = links; }

        public void AddRange(LinkPersistInfo[] infos)
        {
            foreach (var i in infos) Add(i);
        }

        protected override void InsertItem(int index, LinkPersistInfo item)
        {
            base.InsertItem(index, item);
            if (item == null || item.Item == null) return;
            var link = links.Add(item.Item, item.BeginGroup);
            if ((item.UserDefine & BarLinkUserDefines.Caption) != 0) link.UserCaption = item.UserCaption;
        }
    }
}
