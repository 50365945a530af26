// Stand-in for DevExpress DevExpress.Images.ImageResourceCache, written from this project's callers.
using System.Drawing;

namespace DevExpress.Images
{
    /// <summary>DevExpress's own icon library, which the stand-in does not hold: each image is a blank placeholder of the size its name gives.</summary>
    public class ImageResourceCache
    {
        public static ImageResourceCache Default { get; } = new ImageResourceCache();

        public Image GetImage(string uri)
        {
            int size = uri != null && uri.Contains("32x32") ? 32 : 16;
            return new Bitmap(size, size);
        }
    }
}
