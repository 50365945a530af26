// Stand-in for DevExpress DevExpress.XtraEditors.SimpleButtonImageOptions, written from this project's callers.
using System;
using System.Drawing;

namespace DevExpress.XtraEditors
{
    /// <summary>The image of a button: an Image, or the ImageIndex-th image of ImageList.</summary>
    public class SimpleButtonImageOptions
    {
        Image image;
        object imageList;
        int imageIndex = -1;

        internal event EventHandler Changed;

        public Image Image { get { return image; } set { image = value; Changed?.Invoke(this, EventArgs.Empty); } }
        public object ImageList { get { return imageList; } set { imageList = value; Changed?.Invoke(this, EventArgs.Empty); } }
        public int ImageIndex { get { return imageIndex; } set { imageIndex = value; Changed?.Invoke(this, EventArgs.Empty); } }
        public ImageLocation Location { get; set; }
        public ImageAlignToText ImageToTextAlignment { get; set; }
        public string ImageUri { get; set; }

        /// <summary>The image to show: Image when set, else the one picked from ImageList.</summary>
        internal Image Current { get { return image ?? DevExpress.Utils.ImageCollection.GetImage(imageList, imageIndex); } }
    }
}
