// Stand-in for SpreadsheetGear.Data.GetDataFlags, written from this project's callers.
using System;

namespace SpreadsheetGear.Data
{
    [Flags]
    public enum GetDataFlags { None = 0, FormattedText = 1, NoColumnTypes = 2, NoColumnHeaders = 4 }
}
