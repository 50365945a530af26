// Stand-in for the Excel.Application automation object (Excel, COM), written from this project's callers
// (Funciones.ExportaDataGrid2Excel creates it late-bound with CreateObject("Excel.Application")).
// No Excel runs here: the workbooks and their cell values are kept in memory.
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    [ProgId("Excel.Application")]
    [ComVisible(true)]
    public class Application
    {
        public bool Visible { get; set; }
        public Workbooks Workbooks { get; }

        public Application()
        {
            Workbooks = new Workbooks(this);
        }

        internal Workbook ActiveWorkbook { get; set; }
        internal Worksheet ActiveSheet { get; set; }

        /// <summary>The sheets of the active workbook, indexed from 1.</summary>
        public Sheets Worksheets => ActiveWorkbook?.Worksheets;

        /// <summary>The cells of the active sheet.</summary>
        public Range Cells => ActiveSheet?.Cells;

        /// <summary>Closes the workbooks still open.</summary>
        public void Quit()
        {
            Workbooks.Close();
        }
    }
}
