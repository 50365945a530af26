// Stand-in for DevExpress DevExpress.Spreadsheet.ColumnCollection, written from this project's callers.
using ClosedXML.Excel;

namespace DevExpress.Spreadsheet
{
    public class ColumnCollection
    {
        readonly IXLWorksheet sheet;
        internal ColumnCollection(IXLWorksheet sheet) { this.sheet = sheet; }

        /// <summary>Zero-based index of the last column holding data, -1 on an empty sheet.</summary>
        public int LastUsedIndex { get { var c = sheet.LastColumnUsed(); return c == null ? -1 : c.ColumnNumber() - 1; } }

        public Column this[int index] { get { return new Column(sheet, index); } }
    }
}
