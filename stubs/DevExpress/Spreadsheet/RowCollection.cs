// Stand-in for DevExpress DevExpress.Spreadsheet.RowCollection, written from this project's callers.
using ClosedXML.Excel;

namespace DevExpress.Spreadsheet
{
    public class RowCollection
    {
        readonly IXLWorksheet sheet;
        internal RowCollection(IXLWorksheet sheet) { this.sheet = sheet; }

        /// <summary>Zero-based index of the last row holding data, -1 on an empty sheet.</summary>
        public int LastUsedIndex { get { var r = sheet.LastRowUsed(); return r == null ? -1 : r.RowNumber() - 1; } }
    }
}
