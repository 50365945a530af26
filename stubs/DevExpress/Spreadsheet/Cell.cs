// Stand-in for DevExpress DevExpress.Spreadsheet.Cell, written from this project's callers.
using ClosedXML.Excel;

namespace DevExpress.Spreadsheet
{
    public class Cell
    {
        readonly IXLCell cell;
        internal Cell(IXLCell cell) { this.cell = cell; }

        public CellValue Value { get { return new CellValue(cell.Value); } }
    }
}
