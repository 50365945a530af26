// Stand-in for DevExpress DevExpress.XtraBars.Ribbon.GalleryDropDown, written from this project's callers.
using System.ComponentModel;

namespace DevExpress.XtraBars.Ribbon
{
    /// <summary>A drop-down gallery of a ribbon button (shown as a menu of its links).</summary>
    public class GalleryDropDown : PopupMenu
    {
        public GalleryDropDown() { }
        public GalleryDropDown(IContainer container) : base(container) { }
    }
}
