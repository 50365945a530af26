// Stand-in for DevExpress DevExpress.XtraLayout.Utils.Padding, written from this project's callers.
namespace DevExpress.XtraLayout.Utils
{
    /// <summary>Space around a layout item's content, given as left, right, top, bottom.</summary>
    public struct Padding
    {
        public Padding(int all) : this(all, all, all, all) { }
        public Padding(int left, int right, int top, int bottom) { Left = left; Right = right; Top = top; Bottom = bottom; }

        public int Left { get; set; }
        public int Right { get; set; }
        public int Top { get; set; }
        public int Bottom { get; set; }
        public int All { get { return Left; } set { Left = Right = Top = Bottom = value; } }
    }
}
