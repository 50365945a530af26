// Stand-in for DevExpress DevExpress.Pdf.PdfDocumentArea, written from this project's callers.
namespace DevExpress.Pdf
{
    /// <summary>A rectangle on a page (1-based page number).</summary>
    public class PdfDocumentArea
    {
        public PdfDocumentArea(int pageNumber, PdfRectangle area) { PageNumber = pageNumber; Area = area; }
        public int PageNumber { get; private set; }
        public PdfRectangle Area { get; private set; }
    }
}
