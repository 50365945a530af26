// Stand-in for SpreadsheetGear.IRange, written from this project's callers.
using System.Data;

namespace SpreadsheetGear
{
    public interface IRange
    {
        /// <summary>The range given in A1 notation ("B2" or "A1:C3"), relative to this range.</summary>
        IRange this[string address] { get; }
        /// <summary>The rectangle from (row1, column1) to (row2, column2), zero-based offsets from this range's top-left cell.</summary>
        IRange this[int row1, int column1, int row2, int column2] { get; }
        IRange Columns { get; }
        object Value { get; set; }
        /// <summary>Writes the column names in the first row and the rows below, from the range's top-left cell.</summary>
        void CopyFromDataTable(DataTable dataTable, Data.SetDataFlags flags);
        /// <summary>The font of the range's cells (its boldness is written with the sheet).</summary>
        IFont Font { get; }
        /// <summary>The fill of the range's cells (its colour is written with the sheet).</summary>
        IInterior Interior { get; }
        /// <summary>The whole columns the range spans.</summary>
        IRange EntireColumn { get; }
        /// <summary>The number format of the range's cells, written with the sheet.</summary>
        string NumberFormat { get; set; }
        /// <summary>Marks the columns of the range to be sized to their content when saved.</summary>
        void AutoFit();
    }
}
