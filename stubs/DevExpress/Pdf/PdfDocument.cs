// Stand-in for DevExpress DevExpress.Pdf.PdfDocument, written from this project's callers.
using System.Collections.Generic;

namespace DevExpress.Pdf
{
    public class PdfDocument
    {
        public List<PdfPage> Pages { get; } = new List<PdfPage>();
    }
}
