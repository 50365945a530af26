// Part of the DevExpress stand-in: prints and previews a table of texts (a grid's shown columns and rows)
// through WinForms printing, and writes it as a plain PDF. DevExpress renders its own print layouts; this
// is the plain stand-in that lets the callers' print, preview and PDF export run.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace DevExpress.XtraPrinting
{
    internal static class TablePrinter
    {
        static List<string> Lines(List<string> headers, List<object[]> rows)
        {
            var lines = new List<string> { string.Join(" | ", headers) };
            foreach (var r in rows)
            {
                var cells = new string[r.Length];
                for (int i = 0; i < r.Length; i++) cells[i] = Convert.ToString(r[i]);
                lines.Add(string.Join(" | ", cells));
            }
            return lines;
        }

        static PrintDocument Document(string title, List<string> lines)
        {
            var doc = new PrintDocument { DocumentName = title ?? "" };
            int next = 0;
            doc.BeginPrint += (s, e) => next = 0;
            doc.PrintPage += (s, e) =>
            {
                using (var font = new Font(FontFamily.GenericMonospace, 8f))
                {
                    float y = e.MarginBounds.Top, h = font.GetHeight(e.Graphics);
                    while (next < lines.Count && y + h <= e.MarginBounds.Bottom)
                    {
                        e.Graphics.DrawString(lines[next++], font, Brushes.Black, e.MarginBounds.Left, y);
                        y += h;
                    }
                }
                e.HasMorePages = next < lines.Count;
            };
            return doc;
        }

        public static void Preview(string title, List<string> headers, List<object[]> rows)
        {
            using (var dialog = new PrintPreviewDialog { Document = Document(title, Lines(headers, rows)), Text = title ?? "", Width = 900, Height = 700 })
                dialog.ShowDialog();
        }

        public static void Print(string title, List<string> headers, List<object[]> rows)
        {
            Document(title, Lines(headers, rows)).Print();
        }

        /// <summary>Writes the lines as a PDF of A4 pages in Courier.</summary>
        public static void WritePdf(string path, List<string> headers, List<object[]> rows)
        {
            var lines = Lines(headers, rows);
            const int perPage = 60;
            var pages = new List<string>();
            for (int i = 0; i < Math.Max(1, lines.Count); i += perPage)
            {
                var sb = new StringBuilder("BT /F1 8 Tf 10 TL 30 810 Td\n");
                for (int j = i; j < Math.Min(lines.Count, i + perPage); j++)
                    sb.Append('(').Append(Escape(lines[j])).Append(") Tj T*\n");
                sb.Append("ET");
                pages.Add(sb.ToString());
            }
            var objects = new List<string>();
            objects.Add("<< /Type /Catalog /Pages 2 0 R >>");
            var kids = new StringBuilder();
            for (int p = 0; p < pages.Count; p++) kids.Append(4 + p * 2).Append(" 0 R ");
            objects.Add("<< /Type /Pages /Kids [" + kids + "] /Count " + pages.Count + " >>");
            objects.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Courier /Encoding /WinAnsiEncoding >>");
            foreach (var content in pages)
            {
                int contentId = objects.Count + 2;
                objects.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 3 0 R >> >> /Contents " + contentId + " 0 R >>");
                objects.Add("<< /Length " + Encoding.GetEncoding(1252).GetByteCount(content) + " >>\nstream\n" + content + "\nendstream");
            }
            var enc = Encoding.GetEncoding(1252);
            using (var stream = File.Create(path))
            {
                var offsets = new List<long>();
                Action<string> write = t => { var b = enc.GetBytes(t); stream.Write(b, 0, b.Length); };
                write("%PDF-1.4\n");
                for (int i = 0; i < objects.Count; i++)
                {
                    offsets.Add(stream.Position);
                    write((i + 1) + " 0 obj\n" + objects[i] + "\nendobj\n");
                }
                long xref = stream.Position;
                write("xref\n0 " + (objects.Count + 1) + "\n0000000000 65535 f \n");
                foreach (var o in offsets) write(o.ToString("0000000000") + " 00000 n \n");
                write("trailer\n<< /Size " + (objects.Count + 1) + " /Root 1 0 R >>\nstartxref\n" + xref + "\n%%EOF\n");
            }
        }

        static string Escape(string s)
        {
            return (s ?? "").Replace("\\", "\\\\").Replace("(", "\\(").Replace(")", "\\)").Replace("\r", " ").Replace("\n", " ");
        }
    }
}
