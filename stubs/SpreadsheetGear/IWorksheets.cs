// Stand-in for SpreadsheetGear.IWorksheets, written from this project's callers.
namespace SpreadsheetGear
{
    public interface IWorksheets
    {
        int Count { get; }
        /// <summary>Sheets are numbered from 0.</summary>
        IWorksheet this[int index] { get; }
        /// <summary>The sheet with this name (case does not count), or null.</summary>
        IWorksheet this[string name] { get; }
        IWorksheet Add();
    }
}
