// Stand-in for DevExpress DevExpress.Spreadsheet.Worksheet, written from this project's callers.
using ClosedXML.Excel;

namespace DevExpress.Spreadsheet
{
    public class Worksheet
    {
        readonly IXLWorksheet sheet;
        internal Worksheet(IXLWorksheet sheet) { this.sheet = sheet; }

        public string Name { get { return sheet.Name; } }
        public RowCollection Rows { get { return new RowCollection(sheet); } }
        public ColumnCollection Columns { get { return new ColumnCollection(sheet); } }
    }
}
