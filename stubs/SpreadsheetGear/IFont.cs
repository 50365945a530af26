// Stand-in for SpreadsheetGear.IFont, written from this project's callers: the font of a range's cells.
namespace SpreadsheetGear
{
    public interface IFont
    {
        bool Bold { get; set; }
        double Size { get; set; }
    }
}
