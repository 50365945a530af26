// Stand-in for DevExpress DevExpress.Utils.ImageCollection, written from this project's callers.
using System;
using System.ComponentModel;
using System.Drawing;

namespace DevExpress.Utils
{
    /// <summary>A list of images that buttons and bar items take by index.</summary>
    public class ImageCollection : Component, ISupportInitialize
    {
        readonly ImageCollectionImages images;
        ImageCollectionStreamer stream;
        Size imageSize = new Size(16, 16);

        public ImageCollection() { images = new ImageCollectionImages(this); }
        public ImageCollection(IContainer container) : this() { if (container != null) container.Add(this); }

        public ImageCollectionImages Images { get { return images; } }

        public Size ImageSize { get { return imageSize; } set { imageSize = value; } }

        public ImageCollectionStreamer ImageStream
        {
            get { return stream; }
            set
            {
                stream = value;
                if (value == null) return;
                images.Clear();
                foreach (Image image in value.Images) images.Add(image);
            }
        }

        public void InsertImage(Image image, string name, Type resourceType, int index)
        {
            images.Insert(index, image, name);
        }

        internal Image Blank() { return new Bitmap(Math.Max(1, imageSize.Width), Math.Max(1, imageSize.Height)); }

        /// <summary>The image at index of a collection given as object (the callers' ImageList/Images properties), or null.</summary>
        internal static Image GetImage(object collection, int index)
        {
            if (index < 0) return null;
            var dx = collection as ImageCollection;
            if (dx != null) return dx.images[index];
            var wf = collection as System.Windows.Forms.ImageList;
            if (wf != null && index < wf.Images.Count) return wf.Images[index];
            return null;
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
