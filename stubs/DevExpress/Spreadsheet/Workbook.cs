// Stand-in for DevExpress DevExpress.Spreadsheet.Workbook, written from this project's callers.
using System;
using System.IO;
using ClosedXML.Excel;

namespace DevExpress.Spreadsheet
{
    /// <summary>A workbook read from a stream; ClosedXML reads the xlsx file.</summary>
    public class Workbook : IDisposable
    {
        XLWorkbook book;

        public Workbook() { book = new XLWorkbook(); }

        public void LoadDocument(Stream stream, DocumentFormat format)
        {
            if (book != null) book.Dispose();
            book = new XLWorkbook(stream);
        }

        public WorksheetCollection Worksheets { get { return new WorksheetCollection(book); } }

        public void Dispose() { if (book != null) book.Dispose(); }
    }
}
