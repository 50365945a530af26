// Stand-in for DevExpress DevExpress.Utils.GraphicsCache, written from this project's callers.
using System.Drawing;

namespace DevExpress.Utils
{
    /// <summary>The Graphics a handler draws on.</summary>
    public class GraphicsCache
    {
        public GraphicsCache(Graphics graphics) { Graphics = graphics; }
        public Graphics Graphics { get; private set; }
    }
}
