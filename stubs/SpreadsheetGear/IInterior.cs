// Stand-in for SpreadsheetGear.IInterior, written from this project's callers: a range's fill, of which the colour is kept.
namespace SpreadsheetGear
{
    public interface IInterior
    {
        System.Drawing.Color Color { get; set; }
    }

    internal sealed class Interior : IInterior
    {
        private readonly Range range;

        internal Interior(Range range) => this.range = range;

        public System.Drawing.Color Color
        {
            get => range.Fill;
            set => range.Fill = value;
        }
    }
}
