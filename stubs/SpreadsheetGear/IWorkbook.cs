// Stand-in for SpreadsheetGear.IWorkbook, written from this project's callers.
using System.Data;

namespace SpreadsheetGear
{
    public interface IWorkbook
    {
        IWorksheets Worksheets { get; }
        void SaveAs(string fileName, FileFormat fileFormat);
        void Close();
        /// <summary>One table per sheet; the first row of the sheet gives the column names.</summary>
        DataSet GetDataSet(Data.GetDataFlags flags);
    }
}
