// Stand-in for DevExpress DevExpress.Utils.ImageCollectionStreamer, written from this project's callers.
using System;
using System.Collections.Generic;
using System.Drawing;

namespace DevExpress.Utils
{
    /// <summary>The images an ImageCollection keeps in a form's resources.</summary>
    [Serializable]
    public class ImageCollectionStreamer
    {
        readonly List<Image> images = new List<Image>();
        public ImageCollectionStreamer() { }
        internal List<Image> Images { get { return images; } }
    }
}
