// Stand-in for DevExpress DevExpress.Pdf.PdfRectangle, written from this project's callers.
namespace DevExpress.Pdf
{
    /// <summary>A rectangle in PDF points.</summary>
    public class PdfRectangle
    {
        public PdfRectangle(double left, double bottom, double right, double top) { Left = left; Bottom = bottom; Right = right; Top = top; }
        public double Left { get; private set; }
        public double Bottom { get; private set; }
        public double Right { get; private set; }
        public double Top { get; private set; }
        public double Width { get { return Right - Left; } }
        public double Height { get { return Top - Bottom; } }
    }
}
