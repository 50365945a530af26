// Stand-in for DevExpress DevExpress.Spreadsheet.WorksheetCollection, written from this project's callers.
using ClosedXML.Excel;

namespace DevExpress.Spreadsheet
{
    public class WorksheetCollection
    {
        readonly XLWorkbook book;
        internal WorksheetCollection(XLWorkbook book) { this.book = book; }

        public int Count { get { return book.Worksheets.Count; } }

        /// <summary>The sheet at a zero-based index.</summary>
        public Worksheet this[int index] { get { return new Worksheet(book.Worksheet(index + 1)); } }
    }
}
