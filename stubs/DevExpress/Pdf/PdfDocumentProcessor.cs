// Stand-in for DevExpress DevExpress.Pdf.PdfDocumentProcessor, written from this project's callers.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using UglyToad.PdfPig;

namespace DevExpress.Pdf
{
    /// <summary>Reads a PDF: page text, annotations and images come from PdfPig. Pages are not rendered:
    /// CreateBitmap gives a blank image of the page's proportions.</summary>
    public class PdfDocumentProcessor : IDisposable
    {
        UglyToad.PdfPig.PdfDocument pdf;

        public PdfDocument Document { get; private set; }

        public void LoadDocument(string path) { Load(UglyToad.PdfPig.PdfDocument.Open(File.ReadAllBytes(path))); }

        public void LoadDocument(Stream stream)
        {
            using (var copy = new MemoryStream()) { stream.CopyTo(copy); Load(UglyToad.PdfPig.PdfDocument.Open(copy.ToArray())); }
        }

        void Load(UglyToad.PdfPig.PdfDocument document)
        {
            CloseDocument();
            pdf = document;
            Document = new PdfDocument();
            foreach (var page in pdf.GetPages())
            {
                var notes = new List<PdfAnnotation>();
                foreach (var a in page.GetAnnotations()) notes.Add(new PdfAnnotation(a.Content));
                var box = page.CropBox.Bounds;
                Document.Pages.Add(new PdfPage(new PdfRectangle(box.Left, box.Bottom, box.Right, box.Top), notes));
            }
        }

        public void CloseDocument()
        {
            if (pdf != null) pdf.Dispose();
            pdf = null;
            Document = null;
        }

        /// <summary>The text of a page (1-based).</summary>
        public string GetPageText(int pageNumber) { return pdf.GetPage(pageNumber).Text; }

        /// <summary>The images of a page (1-based) that lie in the area.</summary>
        public List<Bitmap> GetImages(PdfDocumentArea area)
        {
            var list = new List<Bitmap>();
            foreach (var image in pdf.GetPage(area.PageNumber).GetImages())
            {
                var b = image.Bounds;
                if (area.Area != null && (b.Right < area.Area.Left || b.Left > area.Area.Right || b.Top < area.Area.Bottom || b.Bottom > area.Area.Top)) continue;
                byte[] png;
                try
                {
                    if (image.TryGetPng(out png)) list.Add(new Bitmap(new MemoryStream(png)));
                    else list.Add(new Bitmap(new MemoryStream(image.RawBytes.ToArray())));
                }
                catch (ArgumentException) { }
            }
            return list;
        }

        /// <summary>A blank image of the page's proportions, largestEdgeLength pixels on its longer side.</summary>
        public Bitmap CreateBitmap(int pageNumber, int largestEdgeLength)
        {
            var box = Document.Pages[pageNumber - 1].TrimBox;
            double scale = largestEdgeLength / Math.Max(1, Math.Max(box.Width, box.Height));
            var bmp = new Bitmap(Math.Max(1, (int)(box.Width * scale)), Math.Max(1, (int)(box.Height * scale)));
            using (var g = Graphics.FromImage(bmp)) g.Clear(Color.White);
            return bmp;
        }

        public void Dispose() { CloseDocument(); }
    }
}
