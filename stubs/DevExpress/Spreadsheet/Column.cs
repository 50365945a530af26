// Stand-in for DevExpress DevExpress.Spreadsheet.Column, written from this project's callers.
using ClosedXML.Excel;

namespace DevExpress.Spreadsheet
{
    public class Column
    {
        readonly IXLWorksheet sheet;
        readonly int index;
        internal Column(IXLWorksheet sheet, int index) { this.sheet = sheet; this.index = index; }

        /// <summary>The cell of this column at a zero-based row index.</summary>
        public Cell this[int rowIndex] { get { return new Cell(sheet.Cell(rowIndex + 1, index + 1)); } }
    }
}
