// Stand-in for the SpreadsheetGear worksheet, written from this project's callers: cell values by row and column (from 1).
using System;
using System.Collections.Generic;
using System.Linq;
using ClosedXML.Excel;

namespace SpreadsheetGear
{
    internal sealed class Worksheet : IWorksheet
    {
        internal readonly Dictionary<(int Row, int Column), object> Values = new Dictionary<(int Row, int Column), object>();
        internal readonly HashSet<int> AutoFitColumns = new HashSet<int>();
        /// <summary>The formats given to ranges (top, left, bottom, right), in order, applied when saved.</summary>
        internal readonly List<(int Top, int Left, int Bottom, int Right, Action<IXLStyle> Apply)> Styles = new List<(int, int, int, int, Action<IXLStyle>)>();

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
