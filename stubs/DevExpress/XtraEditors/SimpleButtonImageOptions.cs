// Stand-in for DevExpress DevExpress.XtraEditors.SimpleButtonImageOptions, written from this project's callers.
using System.Drawing;

namespace DevExpress.XtraEditors
{
    /// <summary>The image of a button: set directly or taken by index from an image list.</summary>
    public class SimpleButtonImageOptions
    {
        internal System.Action Changed;
        Image image;
        object imageList;
        int imageIndex = -1;

        public Image Image { get { return image; } set { image = value; Changed?.Invoke(); } }
        public object ImageList { get { return imageList; } set { imageList = value; Changed?.Invoke(); } }
        public int ImageIndex { get { return imageIndex; } set { imageIndex = value; Changed?.Invoke(); } }
        public ImageLocation Location { get; set; }
        public ImageAlignToText ImageToTextAlignment { get; set; }
        public DevExpress.Utils.DxImageUri ImageUri { get; set; } = new DevExpress.Utils.DxImageUri();
    }
}
