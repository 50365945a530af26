// Stand-in for ExpertPdf's PdfToTextConverter, written from this project's callers (the PDF invoice imports,
// which read the text line by line and, with PreserveLayout, column by column). The text is read by PdfPig:
// the words of a page are grouped into lines by their baseline, top to bottom, and each line ends with CR LF.
// Units, GenerateTextTagForNewLine and LicenseKey are kept and change nothing.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using UglyToad.PdfPig;
using UglyToad.PdfPig.Content;

namespace ExpertPdf
{
    public class PdfToTextConverter
    {
        /// <summary>The password that opens the document, if it has one.</summary>
        public string DocumentOpenPasswordList { get; set; }
        public TextLayout OutputTextLayout { get; set; }
        public TextLayout TextLayout { get { return OutputTextLayout; } set { OutputTextLayout = value; } }
        /// <summary>The first page converted (from 1).</summary>
        public int FirstPageToConvert { get; set; } = 1;
        public int PageNumber { get { return FirstPageToConvert; } set { FirstPageToConvert = value; } }
        /// <summary>The last page converted; 0 goes to the end of the document.</summary>
        public int LastPageToConvert { get; set; }
        /// <summary>Puts a form feed between the pages.</summary>
        public bool OutputPageLayout { get; set; }
        public int Units { get; set; }
        public bool GenerateTextTagForNewLine { get; set; }
        public string LicenseKey { get; set; }

        public string ConvertToText(string pdfFileName)
        {
            var options = new ParsingOptions();
            if (!string.IsNullOrEmpty(DocumentOpenPasswordList)) options.Password = DocumentOpenPasswordList;
            var text = new StringBuilder();
            using (var pdf = PdfDocument.Open(pdfFileName, options))
            {
                int first = Math.Max(1, FirstPageToConvert);
                int last = LastPageToConvert <= 0 ? pdf.NumberOfPages : Math.Min(LastPageToConvert, pdf.NumberOfPages);
                for (int n = first; n <= last; n++)
                {
                    if (n > first && OutputPageLayout) text.Append('\f');
                    foreach (var line in Lines(pdf.GetPage(n))) text.Append(line).Append("\r\n");
                }
            }
            return text.ToString();
        }

        IEnumerable<string> Lines(Page page)
        {
            var words = page.GetWords().Where(w => w.Text.Trim().Length > 0).ToList();
            if (words.Count == 0) yield break;
            // The width of one column: the median width of a letter on the page.
            var widths = words.Select(w => w.BoundingBox.Width / w.Text.Length).OrderBy(x => x).ToList();
            double column = Math.Max(widths[widths.Count / 2], 0.1);
            var line = new List<Word>();
            foreach (var word in words.OrderByDescending(w => w.BoundingBox.Bottom))
            {
                if (line.Count > 0 && Math.Abs(line[0].BoundingBox.Bottom - word.BoundingBox.Bottom) > line[0].BoundingBox.Height / 2)
                {
                    yield return Join(line, page.CropBox.Bounds.Left, column);
                    line.Clear();
                }
                line.Add(word);
            }
            yield return Join(line, page.CropBox.Bounds.Left, column);
        }

        string Join(List<Word> line, double left, double column)
        {
            var text = new StringBuilder();
            foreach (var word in line.OrderBy(w => w.BoundingBox.Left))
            {
                if (text.Length > 0) text.Append(' ');
                if (OutputTextLayout == TextLayout.PreserveLayout)
                    text.Append(' ', Math.Max(0, (int)Math.Round((word.BoundingBox.Left - left) / column) - text.Length));
                text.Append(word.Text);
            }
            return text.ToString();
        }
    }
}
