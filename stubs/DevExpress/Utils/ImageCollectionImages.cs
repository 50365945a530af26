// Stand-in for DevExpress DevExpress.Utils.ImageCollectionImages (ImageCollection.Images), written from this project's callers.
using System.Collections;
using System.Collections.Generic;
using System.Drawing;

namespace DevExpress.Utils
{
    /// <summary>Images of an ImageCollection, each with an optional key. An index past the end gets a blank image, the placeholder for art the resources lack.</summary>
    public class ImageCollectionImages : IEnumerable
    {
        readonly ImageCollection owner;
        readonly List<Image> images = new List<Image>();
        readonly List<string> keys = new List<string>();

        internal ImageCollectionImages(ImageCollection owner) { this.owner = owner; }

        public int Count { get { return images.Count; } }

        public Image this[int index] { get { return index >= 0 && index < images.Count ? images[index] : null; } }

        public Image this[string key] { get { int i = keys.IndexOf(key); return i < 0 ? null : images[i]; } }

        public int Add(Image image) { return Add(image, null); }

        public int Add(Image image, string key)
        {
            images.Add(image ?? owner.Blank());
            keys.Add(key);
            return images.Count - 1;
        }

        internal void Insert(int index, Image image, string key)
        {
            if (index < 0 || index > images.Count) index = images.Count;
            images.Insert(index, image ?? owner.Blank());
            keys.Insert(index, key);
        }

        public void SetKeyName(int index, string name)
        {
            while (images.Count <= index) Add(null);
            keys[index] = name;
        }

        internal void Clear() { images.Clear(); keys.Clear(); }

        public IEnumerator GetEnumerator() { return images.GetEnumerator(); }
    }
}
