// Stand-in for DevExpress DevExpress.XtraBars.BarItemImageOptions, written from this project's callers.
using System.Drawing;

namespace DevExpress.XtraBars
{
    /// <summary>The images of a bar item: set directly or taken by index from the owner's image lists.</summary>
    public class BarItemImageOptions
    {
        internal System.Action Changed;
        Image image, largeImage;
        int imageIndex = -1, largeImageIndex = -1;

        public Image Image { get { return image; } set { image = value; Changed?.Invoke(); } }
        public Image LargeImage { get { return largeImage; } set { largeImage = value; Changed?.Invoke(); } }
        public int ImageIndex { get { return imageIndex; } set { imageIndex = value; Changed?.Invoke(); } }
        public int LargeImageIndex { get { return largeImageIndex; } set { largeImageIndex = value; Changed?.Invoke(); } }
        public DevExpress.Utils.DefaultBoolean AllowGlyphSkinning { get; set; } = DevExpress.Utils.DefaultBoolean.Default;
        public DevExpress.Utils.Svg.SvgImage SvgImage { get; set; }

        public string ImageUri { get; set; }
        public int DisabledLargeImageIndex { get; set; } = -1;

    }
}
