// Stand-in for DevExpress DevExpress.Pdf.PdfAnnotation, written from this project's callers.
namespace DevExpress.Pdf
{
    public class PdfAnnotation
    {
        internal PdfAnnotation(string contents) { Contents = contents; }
        public string Contents { get; private set; }
    }
}
