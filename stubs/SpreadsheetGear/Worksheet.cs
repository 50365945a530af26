// Stand-in for the SpreadsheetGear worksheet, written from this project's callers: cell values by row and column (from 1).
using System.Collections.Generic;
using System.Linq;

namespace SpreadsheetGear
{
    internal sealed class Worksheet : IWorksheet
    {
        internal readonly Dictionary<(int Row, int Column), object> Values = new Dictionary<(int Row, int Column), object>();
        internal readonly HashSet<int> AutoFitColumns = new HashSet<int>();
        /// <summary>The ranges (top, left, bottom, right) written bold, and the number formats of ranges.</summary>
        internal readonly HashSet<(int, int, int, int)> Bold = new HashSet<(int, int, int, int)>();
        internal readonly Dictionary<(int, int, int, int), string> Formats = new Dictionary<(int, int, int, int), string>();
        /// <summary>The font sizes and fill colours given to ranges.</summary>
        internal readonly Dictionary<(int, int, int, int), double> FontSizes = new Dictionary<(int, int, int, int), double>();
        internal readonly Dictionary<(int, int, int, int), System.Drawing.Color> Fills = new Dictionary<(int, int, int, int), System.Drawing.Color>();

        public string Name { get; set; }

        public IRange Cells => new Range(this, 1, 1, 1048576, 16384);

        public IRange UsedRange => Values.Count == 0
            ? new Range(this, 1, 1, 1, 1)
            : new Range(this, Values.Keys.Min(k => k.Row), Values.Keys.Min(k => k.Column), Values.Keys.Max(k => k.Row), Values.Keys.Max(k => k.Column));

        internal object Get(int row, int column) => Values.TryGetValue((row, column), out var value) ? value : null;

        internal void Set(int row, int column, object value)
        {
            if (value == null) Values.Remove((row, column)); else Values[(row, column)] = value;
        }
    }
}
