// Stand-in for SpreadsheetGear.IInterior, written from this project's callers: the fill of a range's cells.
namespace SpreadsheetGear
{
    public interface IInterior
    {
        System.Drawing.Color Color { get; set; }
    }
}
