// Stand-in for DevExpress DevExpress.Pdf.PdfPage, written from this project's callers.
using System.Collections.Generic;

namespace DevExpress.Pdf
{
    public class PdfPage
    {
        internal PdfPage(PdfRectangle trimBox, List<PdfAnnotation> annotations) { TrimBox = trimBox; Annotations = annotations; }
        public PdfRectangle TrimBox { get; private set; }
        public List<PdfAnnotation> Annotations { get; private set; }
    }
}
