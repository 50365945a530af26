// Stand-in for SpreadsheetGear.Factory, written from this project's callers.
namespace SpreadsheetGear
{
    public static class Factory
    {
        /// <summary>A new workbook with one empty sheet, "Hoja1".</summary>
        public static IWorkbook GetWorkbook() => new Workbook();

        /// <summary>A new workbook with one empty sheet; the culture is the callers' (the stand-in writes values as they are).</summary>
        public static IWorkbook GetWorkbook(System.Globalization.CultureInfo culture) => new Workbook();

        /// <summary>Opens an .xlsx file (read through ClosedXML).</summary>
        public static IWorkbook GetWorkbook(string fileName) => Workbook.Open(fileName);
    }
}
