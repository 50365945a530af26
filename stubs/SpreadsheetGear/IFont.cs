// Stand-in for SpreadsheetGear.IFont, written from this project's callers: a range's font, of which boldness is kept.
namespace SpreadsheetGear
{
    public interface IFont
    {
        bool Bold { get; set; }
        double Size { get; set; }
    }

    internal sealed class Font : IFont
    {
        private readonly Range range;

        internal Font(Range range) => this.range = range;

        public bool Bold
        {
            get => range.Bold;
            set => range.Bold = value;
        }

        public double Size
        {
            get => range.FontSize;
            set => range.FontSize = value;
        }
    }
}
