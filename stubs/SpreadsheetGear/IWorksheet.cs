// Stand-in for SpreadsheetGear.IWorksheet, written from this project's callers.
namespace SpreadsheetGear
{
    public interface IWorksheet
    {
        string Name { get; set; }
        /// <summary>All the cells of the sheet; Cells["B2"] is one of them.</summary>
        IRange Cells { get; }
        /// <summary>The smallest range that holds every cell with a value.</summary>
        IRange UsedRange { get; }
    }
}
