// Stand-in for DevExpress DevExpress.XtraPrinting.Drawing.PageWatermark, written from this project's callers.
namespace DevExpress.XtraPrinting.Drawing
{
    /// <summary>The text printed across a report's pages.</summary>
    public class PageWatermark
    {
        public string Text { get; set; }
    }
}
